' Adds a fixed set of twenty-nine tables to the database, creating only those that
' fSeJaExisteTabela reports as missing, in a fixed order. For each missing table it builds a
' CREATE TABLE statement from column fragments returned by fTpDado, records which check comes next
' on the stack sPassos, and jumps to the shared Proximo section. Proximo executes the statement on
' mHdlADO, advances the progress display held in oProg, and jumps back to the recorded check.
' Tables that already exist are passed over without running anything or moving the progress
' counter. Any runtime error goes to TrataErro, where the user chooses to continue past the
' failing statement or stop, and the function returns an empty string on completion or the error
' text when stopped.
Imports VBLibrary

Partial Module Pack1
    ''' <summary>
    ''' Returns an empty string when the last check is passed and the error text when the user
    ''' declines to continue after an error. Both the normal end and the stop path run
    ''' oProg.CR_Termina at Fim before returning. The function is written as one straight sequence
    ''' of labelled blocks joined by GoTo rather than as a loop, so the only state carried from one
    ''' block to the next is in the locals declared below.
    ''' </summary>
    Public Function fSvcPack593C() As String
        ' Counts the CREATE statements executed during this run. Only Proximo increments it, so a
        ' table that already exists adds nothing. As a Short it starts at 0, and with twenty-nine
        ' blocks it can reach at most 29, well inside its range.
        Dim iCont As Short
        ' Percentage of the progress bar that each executed statement is worth; it is multiplied
        ' by iCont in Proximo to get the value shown.
        Dim dFator As Double
        ' Acts as a return address for the shared Proximo section. Each block pushes the number of
        ' the label that follows it just before jumping to Proximo, and Proximo pops that number
        ' and jumps there. Because every push is matched by one pop before the next block can push
        ' again, the stack holds at most one entry in normal flow. A new block added to this chain
        ' needs its own push value, a matching Case in Proximo, and a label to land on.
        Dim sPassos As Stack(Of Integer) = New Stack(Of Integer)

        ' From here on, every runtime error, including errors raised by the database while a
        ' statement executes and the explicit Err.Raise in Proximo, transfers control to
        ' TrataErro. Declarations above this line cannot fail in a way that escapes it, since they
        ' only allocate locals.
        On Error GoTo TrataErro

        ' Holds the statement currently being built or executed. It is rebuilt from scratch at the
        ' start of each block, and TrataErro prints its full text, so after a failure the user
        ' sees exactly the statement that the database rejected.
        Dim sSql As String = ""
        ' Reused for two things: the position where the CREATE prefix starts in sSql when the
        ' table name is extracted, and the value returned by CR_SetProgresso.
        Dim iROrigem As Short
        ' Position of the first opening parenthesis in sSql; together with iROrigem it bounds the
        ' table name that Proximo cuts out of the statement.
        Dim iRDestino As Short
        ' Caption shown on the progress display and included in the error message. Each block sets
        ' it before building its statement, so a failure while building or executing names the
        ' table being worked on.
        Dim sProcesso As String = ""
        ' Table name extracted from the CREATE statement in Proximo and handed to
        ' sSetPermiteStrNula.
        Dim sTabela As String = ""
        ' Error text built in TrataErro; it also becomes the function result when the user stops.
        Dim sErro As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Called once, before the first existence check, with the four strings declared just above
        ' passed in the order sAlt, sInc, sAP, sFP, which is not their declaration order.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' One share per CREATE block: 100 / 29 is about 3.448, so after the tenth executed
        ' statement the bar shows about 34.48, and after all twenty-nine it shows 100. If some
        ' tables already exist, iCont stays lower and the bar stops short of 100 until FimCria
        ' sets it explicitly. Adding or removing a block without changing the divisor makes the
        ' per-table step wrong.
        dFator = 100 / 29

        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ACID_TRABALHO") Then
            ' Set before the statement is built so that the progress caption and any error message
            ' both refer to this table. The same pattern is repeated in every block below, each
            ' with its own caption.
            sProcesso = "Criando ESO_ACID_TRABALHO"
            ' The prefix is "CREATE ", then mTableComplemento, then " TABLE". Proximo searches
            ' sSql for this exact prefix to find the table name, so any change to how the prefix
            ' is written here must be made in Proximo too, or the name will not be found.
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRABALHO ("
            ' No comma or other separator is written between one column fragment and the next, nor
            ' before the Constraint clause, so each fTpDado result has to supply its own trailing
            ' separator for the statement to parse. In this table the third argument is True
            ' exactly for the six columns that form the primary key below.
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            ' chvIdentificacao is part of the key and is passed True; cpfTrab, nisTrab and
            ' CodPessoa, which sit between the key columns, are passed False and are not in the
            ' key.
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSql = sSql & "codCateg " & fTpDado(10, 3, False, 0)
            sSql = sSql & "dtNascto " & fTpDado(8, 0, False, 0)
            sSql = sSql & "codCargo " & fTpDado(10, 30, False, 0)
            sSql = sSql & "dtAcidente " & fTpDado(8, 0, False, 0)
            sSql = sSql & "horaAcidente " & fTpDado(10, 4, False, 0)
            sSql = sSql & "horasTrabAntesAcidente " & fTpDado(3, 0, False, 0)
            sSql = sSql & "tpAcidente " & fTpDado(3, 0, False, 0)
            sSql = sSql & "tpCat " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indCatParcial " & fTpDado(10, 1, False, 0)
            sSql = sSql & "indCatObito " & fTpDado(10, 1, False, 0)
            sSql = sSql & "indComunicPolicia " & fTpDado(10, 1, False, 0)
            sSql = sSql & "codSitGeradora " & fTpDado(10, 10, False, 0)
            sSql = sSql & "tpLocal " & fTpDado(3, 0, False, 0)
            sSql = sSql & "descLocal " & fTpDado(10, 80, False, 0)
            sSql = sSql & "descLogradouro " & fTpDado(10, 80, False, 0)
            sSql = sSql & "nrLogradouroLocal " & fTpDado(10, 10, False, 0)
            sSql = sSql & "codMunicipio " & fTpDado(10, 10, False, 0)
            sSql = sSql & "uf " & fTpDado(10, 2, False, 0)
            sSql = sSql & "cnpjLocalAcidente " & fTpDado(10, 20, False, 0)
            sSql = sSql & "codCNES " & fTpDado(10, 10, False, 0)
            sSql = sSql & "dtAtendimento " & fTpDado(8, 0, False, 0)
            sSql = sSql & "hrAtendimento " & fTpDado(10, 4, False, 0)
            sSql = sSql & "indInternacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "durTratamento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indAfastamento " & fTpDado(10, 1, False, 0)
            sSql = sSql & "descLesao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "descLesao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "descLesao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "descLesao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "diagProvavel1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "diagProvavel2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "diagProvavel3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "diagProvavel4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "codCID " & fTpDado(10, 10, False, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "nomeMedico " & fTpDado(10, 80, False, 0)
            sSql = sSql & "nrCRM " & fTpDado(10, 20, False, 0)
            sSql = sSql & "ufCRM " & fTpDado(10, 2, False, 0)
            sSql = sSql & "dtCatOrigem " & fTpDado(8, 0, False, 0)
            sSql = sSql & "nrCatOrigem " & fTpDado(10, 20, False, 0)
            ' ChaveAlteracao is the last column fragment in almost every table here; the
            ' Constraint clause follows it directly with no separator written by this code.
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            ' The constraint name is fixed text; every block in this function uses a different
            ' name, so two tables never try to create a key with the same name.
            sSql = sSql & "Constraint PK_ESO_ACTRA "
            ' The key spans six columns, so two rows may repeat chvIdentificacao and DtOcorrencia
            ' only when DataGeracao, HoraGeracao, CodEmpresa or NroFilial differ. The key names
            ' ChvIdentificacao while the column was written chvIdentificacao; the identifiers are
            ' unquoted, so SQL matches them regardless of case.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia)"

            ' When mClasseBD is 1, the statement ends as "Primary Key(...) USING INDEX TABLESPACE
            ' <gsTSINDEX>) TABLESPACE <gsTSDADOS>": the index clause sits inside the column list
            ' so it belongs to the key constraint, and the data tablespace follows the closing
            ' parenthesis.
            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                ' For any other value of mClasseBD, only the closing parenthesis of the column
                ' list is added, so the database places the table and its key index where it does
                ' by default.
                sSql = sSql & ")"
            End If
            ' Records that, once Proximo has executed this statement, control must resume at
            ' Label1, the check for the next table.
            sPassos.Push(1)
            ' The statement is not executed here; Proximo runs it, so a block that skipped this
            ' jump would leave its statement unexecuted and the next block would simply overwrite
            ' sSql.
            GoTo Proximo
        End If

' Reached either when Proximo pops 1 after creating ESO_ACID_TRABALHO, or by falling through
' because that table already existed. Either way the next check runs, so the order of the blocks
' is the order in which missing tables are created.
Label1:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ACID_TRAB_PART_ATINGIDA") Then
            ' The column list below starts with the same ten leading columns as ESO_ACID_TRABALHO,
            ' from DataGeracao through matricula.
            sProcesso = "Criando ESO_ACID_TRAB_PART_ATINGIDA"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_PART_ATINGIDA ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            ' codParteAtingida is passed True and is the only column added to the key beyond the
            ' six key columns of ESO_ACID_TRABALHO.
            sSql = sSql & "codParteAtingida " & fTpDado(10, 10, True, 0)
            sSql = sSql & "nomeParteAtingida " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ACTRAPA "
            ' The key is ESO_ACID_TRABALHO's six-column key plus codParteAtingida, so several rows
            ' here can share those six values as long as codParteAtingida differs. No foreign key
            ' is declared, so nothing in the database ties these rows to a row of
            ' ESO_ACID_TRABALHO.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, codParteAtingida)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 2 and jump to Label2, the check for ESO_ACID_TRAB_AG_CAUSADOR.
            sPassos.Push(2)
            GoTo Proximo
        End If

' Reached after ESO_ACID_TRAB_PART_ATINGIDA was created in Proximo or found to exist already.
Label2:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ACID_TRAB_AG_CAUSADOR") Then
            sProcesso = "Criando ESO_ACID_TRAB_AG_CAUSADOR"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_AG_CAUSADOR ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            ' As with codParteAtingida in the previous table, codAgenteCausador is passed True and
            ' is the one column that extends the six-column key.
            sSql = sSql & "codAgenteCausador " & fTpDado(10, 10, True, 0)
            sSql = sSql & "nomeAgenteCausador " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ACTRAAGC "
            ' A second row for the same six leading key values is accepted only when
            ' codAgenteCausador differs; a duplicate pair is rejected by the database at insert
            ' time.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, codAgenteCausador)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 3 and continue at Label3.
            sPassos.Push(3)
            GoTo Proximo
        End If

' Reached after ESO_ACID_TRAB_AG_CAUSADOR was created or found to exist.
Label3:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ACID_TRAB_TESTEMUNHA") Then
            sProcesso = "Criando ESO_ACID_TRAB_TESTEMUNHA"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ACID_TRAB_TESTEMUNHA ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            ' NroTestemunha is passed True and is the column that extends the six-column key;
            ' unlike codParteAtingida and codAgenteCausador, it is built with the first argument 3
            ' rather than 10.
            sSql = sSql & "NroTestemunha " & fTpDado(3, 0, True, 0)
            sSql = sSql & "nomeTestemunha " & fTpDado(10, 80, False, 0)
            sSql = sSql & "descLogradouro " & fTpDado(10, 80, False, 0)
            sSql = sSql & "nrLogradouro " & fTpDado(10, 10, False, 0)
            sSql = sSql & "bairro " & fTpDado(10, 30, False, 0)
            sSql = sSql & "codMunicipio " & fTpDado(10, 10, False, 0)
            sSql = sSql & "uf " & fTpDado(10, 2, False, 0)
            sSql = sSql & "cep " & fTpDado(10, 8, False, 0)
            sSql = sSql & "telefone " & fTpDado(10, 15, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ACTRATE "
            ' Rows repeat the same six leading key values and are told apart only by
            ' NroTestemunha.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, NroTestemunha)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 4 and continue at Label4.
            sPassos.Push(4)
            GoTo Proximo
        End If

' Reached after ESO_ACID_TRAB_TESTEMUNHA was created or found to exist.
Label4:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then
            ' Unlike the four tables above, this one has no DtOcorrencia column; its key ends with
            ' dtAfastamento and codMotAfastamento instead.
            sProcesso = "Criando ESO_AFAST_TEMPORARIO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMPORARIO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtAfastamento and codMotAfastamento are the only columns after nomeTrab passed True,
            ' and both end the primary key below.
            sSql = sSql & "dtAfastamento " & fTpDado(8, 0, True, 0)
            sSql = sSql & "codMotAfastamento " & fTpDado(10, 2, True, 0)
            sSql = sSql & "tpAcidenteTransito " & fTpDado(3, 0, False, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "codCID " & fTpDado(10, 10, False, 0)
            sSql = sSql & "qtdDiasAfastamento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nomeMedico " & fTpDado(10, 80, False, 0)
            sSql = sSql & "nrCRM " & fTpDado(10, 20, False, 0)
            sSql = sSql & "ufCRM " & fTpDado(10, 2, False, 0)
            sSql = sSql & "cnpjCessionario " & fTpDado(10, 20, False, 0)
            sSql = sSql & "infoOnus " & fTpDado(3, 0, False, 0)
            sSql = sSql & "cnpjSindicato " & fTpDado(10, 20, False, 0)
            sSql = sSql & "infoOnusRemuneracao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_AFATEMP "
            ' Five of the leading columns, DataGeracao through ChvIdentificacao, open the key as
            ' in the earlier tables; dtAfastamento and codMotAfastamento complete it.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAfastamento, codMotAfastamento)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 5 and continue at Label5.
            sPassos.Push(5)
            GoTo Proximo
        End If

' Reached after ESO_AFAST_TEMPORARIO was created or found to exist.
Label5:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_AFAST_TEMP_ALTERACAO") Then
            sProcesso = "Criando ESO_AFAST_TEMP_ALTERACAO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMP_ALTERACAO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtAltMotivo and codMotivoAnterior are passed True and close the key;
            ' codMotAfastamento, which was a key column in ESO_AFAST_TEMPORARIO, is passed False
            ' here and is not part of this table's key.
            sSql = sSql & "dtAltMotivo " & fTpDado(8, 0, True, 0)
            sSql = sSql & "codMotivoAnterior " & fTpDado(10, 2, True, 0)
            sSql = sSql & "codMotAfastamento " & fTpDado(10, 2, False, 0)
            sSql = sSql & "indEfeitoRetroativo " & fTpDado(10, 1, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_AFAALT "
            ' Uniqueness rests on dtAltMotivo and codMotivoAnterior after the five shared leading
            ' columns, so two rows that differ only in codMotAfastamento would collide.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAltMotivo, codMotivoAnterior)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 6 and continue at Label6.
            sPassos.Push(6)
            GoTo Proximo
        End If

' Reached after ESO_AFAST_TEMP_ALTERACAO was created or found to exist.
Label6:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_AFAST_TEMP_RETORNO") Then
            sProcesso = "Criando ESO_AFAST_TEMP_RETORNO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_TEMP_RETORNO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtRetorno and codMotAfastamento are passed True and end the key; here
            ' codMotAfastamento is again a key column, as in ESO_AFAST_TEMPORARIO.
            sSql = sSql & "dtRetorno " & fTpDado(8, 0, True, 0)
            sSql = sSql & "codMotAfastamento " & fTpDado(10, 2, True, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_AFARET "
            ' Same shape as ESO_AFAST_TEMPORARIO's key, with dtRetorno in place of dtAfastamento.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtRetorno, codMotAfastamento)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 7 and continue at Label7.
            sPassos.Push(7)
            GoTo Proximo
        End If

' Reached after ESO_AFAST_TEMP_RETORNO was created or found to exist.
Label7:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ESTABIL_INICIO") Then
            sProcesso = "Criando ESO_ESTABIL_INICIO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ESTABIL_INICIO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            ' DtOcorrencia exists in this table but is passed False and is left out of the key,
            ' unlike in ESO_ACID_TRABALHO where it is a key column.
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, False, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtIniEstabilidade and codMotivoEstabilidade are passed True and are the two columns
            ' that end the key.
            sSql = sSql & "dtIniEstabilidade " & fTpDado(8, 0, True, 0)
            sSql = sSql & "codMotivoEstabilidade " & fTpDado(3, 0, True, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ESTINI "
            ' Five shared leading columns plus dtIniEstabilidade and codMotivoEstabilidade make up
            ' the key.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtIniEstabilidade, codMotivoEstabilidade)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 8 and continue at Label8.
            sPassos.Push(8)
            GoTo Proximo
        End If

' Reached after ESO_ESTABIL_INICIO was created or found to exist.
Label8:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ESTABIL_TERMINO") Then
            sProcesso = "Criando ESO_ESTABIL_TERMINO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ESTABIL_TERMINO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "DtOcorrencia " & fTpDado(8, 0, False, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' Mirrors ESO_ESTABIL_INICIO column for column except that dtFimEstabilidade takes the
            ' place of dtIniEstabilidade in both the column list and the key.
            sSql = sSql & "dtFimEstabilidade " & fTpDado(8, 0, True, 0)
            sSql = sSql & "codMotivoEstabilidade " & fTpDado(3, 0, True, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ESTFIM "
            ' Key differs from ESO_ESTABIL_INICIO's only in its date column.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtFimEstabilidade, codMotivoEstabilidade)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 9 and continue at Label9.
            sPassos.Push(9)
            GoTo Proximo
        End If

' Reached after ESO_ESTABIL_TERMINO was created or found to exist.
Label9:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ASO") Then
            sProcesso = "Criando ESO_ASO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ASO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtASO and tpASO are passed True and end the key; the three ASO child tables below
            ' repeat these two columns in their own keys.
            sSql = sSql & "dtASO " & fTpDado(8, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(3, 0, True, 0)
            sSql = sSql & "resultadoASO " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nisResponsavelMonit " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nrCRMRespMonit " & fTpDado(10, 10, False, 0)
            sSql = sSql & "ufCRMRespMonit " & fTpDado(10, 2, False, 0)
            sSql = sSql & "nomeMedico " & fTpDado(10, 80, False, 0)
            sSql = sSql & "foneContato " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nrCRM " & fTpDado(10, 20, False, 0)
            sSql = sSql & "ufCRM " & fTpDado(10, 2, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ASO "
            ' The key writes dtAso and tpAso while the columns were declared dtASO and tpASO; the
            ' unquoted identifiers match regardless of case.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, dtAso, tpAso)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 10 and continue at Label10.
            sPassos.Push(10)
            GoTo Proximo
        End If

' Reached after ESO_ASO was created or found to exist.
Label10:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ASO_EXAMES") Then
            sProcesso = "Criando ESO_ASO_EXAMES"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ASO_EXAMES ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            ' This table carries only the five shared leading key columns plus matricula before
            ' dtASO; the event-export columns present in ESO_ASO are not repeated here.
            sSql = sSql & "dtASO " & fTpDado(8, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(3, 0, True, 0)
            ' codExame is passed True and is the column that extends ESO_ASO's key.
            sSql = sSql & "codExame " & fTpDado(10, 10, True, 0)
            sSql = sSql & "dtExame " & fTpDado(8, 0, False, 0)
            sSql = sSql & "descExame " & fTpDado(10, 80, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ASOEXM "
            ' The key text is split over two concatenations: this piece ends with ", " and the
            ' next continues the same column list, so a missing trailing comma here would break
            ' the statement.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            sSql = sSql & "dtASO, tpASO,codExame)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 11 and continue at Label11.
            sPassos.Push(11)
            GoTo Proximo
        End If

' Reached after ESO_ASO_EXAMES was created or found to exist.
Label11:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ASO_RISCOS") Then
            sProcesso = "Criando ESO_ASO_RISCOS"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ASO_RISCOS ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "dtASO " & fTpDado(8, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(3, 0, True, 0)
            ' CodGrupoRisco and CodRisco are passed False and stay out of the key; uniqueness
            ' comes from CodAgente instead.
            sSql = sSql & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            sSql = sSql & "CodRisco " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DenominacaoRisco " & fTpDado(10, 80, False, 0)
            sSql = sSql & "CodAgente " & fTpDado(10, 10, True, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ASORISC "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' ESO_ASO's key extended by CodAgente, so each agent can appear once per row of that
            ' key.
            sSql = sSql & "dtASO, tpASO,CodAgente)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 12 and continue at Label12.
            sPassos.Push(12)
            GoTo Proximo
        End If

' Reached after ESO_ASO_RISCOS was created or found to exist.
Label12:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ASO_MONITBIO") Then
            sProcesso = "Criando ESO_ASO_MONITBIO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ASO_MONITBIO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "dtASO " & fTpDado(8, 0, True, 0)
            sSql = sSql & "tpASO " & fTpDado(3, 0, True, 0)
            ' codExame and codAgenteQuimico are both passed True, giving this table the longest
            ' ASO key: two columns beyond ESO_ASO's key.
            sSql = sSql & "codExame " & fTpDado(10, 10, True, 0)
            sSql = sSql & "codAgenteQuimico " & fTpDado(10, 10, True, 0)
            sSql = sSql & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            sSql = sSql & "CodRisco " & fTpDado(3, 0, False, 0)
            sSql = sSql & "matBiologico " & fTpDado(3, 0, False, 0)
            sSql = sSql & "codAnalise " & fTpDado(10, 10, False, 0)
            sSql = sSql & "expExcessiva " & fTpDado(10, 1, False, 0)
            sSql = sSql & "ordemExame " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indResultado " & fTpDado(3, 0, False, 0)
            sSql = sSql & "dtIniMonitoracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "dtFimMonitoracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ASOMONIT "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' A row is unique per exam and chemical agent within one ESO_ASO key value; the
            ' remaining columns, from CodGrupoRisco on, are passed False and are not part of it.
            sSql = sSql & "dtASO, tpASO,codExame,codAgenteQuimico)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 13 and continue at Label13.
            sPassos.Push(13)
            GoTo Proximo
        End If

' Reached after ESO_ASO_MONITBIO was created or found to exist.
Label13:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_AVISO_FERIAS") Then
            sProcesso = "Criando ESO_AVISO_FERIAS"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AVISO_FERIAS ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSql = sSql & "dtAvisoFerias " & fTpDado(8, 0, False, 0)
            ' dtIniGozo and dtIniPerAquisicao are passed True and end the key; their paired end
            ' dates and dtAvisoFerias are passed False.
            sSql = sSql & "dtIniGozo " & fTpDado(8, 0, True, 0)
            sSql = sSql & "dtFimGozo " & fTpDado(8, 0, False, 0)
            sSql = sSql & "dtIniPerAquisicao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "dtFimPerAquisicao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "indAbonoPecunicario " & fTpDado(10, 1, False, 0)
            sSql = sSql & "tpFerias " & fTpDado(3, 0, False, 0)
            ' Unlike the four observacao columns used elsewhere in this function, this table has a
            ' single observacao column, built with 255 as the second argument rather than 250.
            sSql = sSql & "observacao " & fTpDado(10, 255, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_AVFER "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' Two rows with the same five leading key values are allowed only when dtIniGozo or
            ' dtIniPerAquisicao differs.
            sSql = sSql & "dtIniGozo, dtIniPerAquisicao)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 14 and continue at Label14.
            sPassos.Push(14)
            GoTo Proximo
        End If

' Reached after ESO_AVISO_FERIAS was created or found to exist.
Label14:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_COND_DIF_INICIO") Then
            sProcesso = "Criando ESO_COND_DIF_INICIO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_COND_DIF_INICIO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtIniCondicao, CodGrupoRisco and CodRisco are passed True and end the key, so the
            ' key grows to eight columns.
            sSql = sSql & "dtIniCondicao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "CodGrupoRisco " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodRisco " & fTpDado(3, 0, True, 0)
            sSql = sSql & "DenominacaoRisco " & fTpDado(10, 80, False, 0)
            sSql = sSql & "tpCondicao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "codAgente " & fTpDado(10, 10, False, 0)
            sSql = sSql & "intensidConcentracao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tecMedicao " & fTpDado(10, 100, False, 0)

            ' The blank source line above does not break the statement: sSql keeps accumulating,
            ' and each fragment still depends on fTpDado for its separator.
            sSql = sSql & "utilizacaoEPC " & fTpDado(3, 0, False, 0)
            sSql = sSql & "utilizacaoEPI " & fTpDado(3, 0, False, 0)
            sSql = sSql & "medProtecao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "condFuncionamento " & fTpDado(10, 1, False, 0)
            sSql = sSql & "prazoValidade " & fTpDado(10, 1, False, 0)
            sSql = sSql & "periodicTroca " & fTpDado(10, 1, False, 0)
            sSql = sSql & "higienizacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_CDINI "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' ESO_COND_DIF_INICIO_EPI below repeats these same eight columns at the front of its
            ' own key.
            sSql = sSql & "dtIniCondicao, CodGrupoRisco,CodRisco)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 15 and continue at Label15.
            sPassos.Push(15)
            GoTo Proximo
        End If

' Reached after ESO_COND_DIF_INICIO was created or found to exist.
Label15:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_COND_DIF_INICIO_EPI") Then
            sProcesso = "Criando ESO_COND_DIF_INICIO_EPI"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_COND_DIF_INICIO_EPI ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "dtIniCondicao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "CodGrupoRisco " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodRisco " & fTpDado(3, 0, True, 0)
            ' codEquipamento is passed True and extends ESO_COND_DIF_INICIO's eight-column key to
            ' nine.
            sSql = sSql & "codEquipamento " & fTpDado(10, 10, True, 0)
            sSql = sSql & "caEPI " & fTpDado(10, 50, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_CDINIEPI "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' No foreign key is declared, so these rows can be inserted whether or not a matching
            ' ESO_COND_DIF_INICIO row exists.
            sSql = sSql & "dtIniCondicao, CodGrupoRisco,CodRisco,codEquipamento)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 16 and continue at Label16.
            sPassos.Push(16)
            GoTo Proximo
        End If

' Reached after ESO_COND_DIF_INICIO_EPI was created or found to exist.
Label16:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_COND_DIF_TERMINO") Then
            sProcesso = "Criando ESO_COND_DIF_TERMINO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_COND_DIF_TERMINO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' Same key shape as ESO_COND_DIF_INICIO with dtFimCondicao in place of dtIniCondicao;
            ' the protection-related columns of that table are not repeated here.
            sSql = sSql & "dtFimCondicao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "CodGrupoRisco " & fTpDado(3, 0, True, 0)
            sSql = sSql & "CodRisco " & fTpDado(3, 0, True, 0)
            sSql = sSql & "DenominacaoRisco " & fTpDado(10, 80, False, 0)
            sSql = sSql & "tpCondicao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "codAgente " & fTpDado(10, 10, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_CDTER "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' Eight columns in total: the five shared leading ones plus dtFimCondicao,
            ' CodGrupoRisco and CodRisco.
            sSql = sSql & "dtFimCondicao, CodGrupoRisco,CodRisco)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 17 and continue at Label17.
            sPassos.Push(17)
            GoTo Proximo
        End If

' Reached after ESO_COND_DIF_TERMINO was created or found to exist.
Label17:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_AVISO_PREVIO") Then
            sProcesso = "Criando ESO_AVISO_PREVIO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AVISO_PREVIO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtAvisoPrevio and dtProjAfastamento are both passed True, yet only dtAvisoPrevio
            ' enters the key below.
            sSql = sSql & "dtAvisoPrevio " & fTpDado(8, 0, True, 0)
            sSql = sSql & "dtProjAfastamento " & fTpDado(8, 0, True, 0)
            sSql = sSql & "tpAvisoPrevio " & fTpDado(3, 0, False, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_AVPRE "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' With a single date after the five shared leading columns, one dtAvisoPrevio value
            ' can appear only once per combination of those columns.
            sSql = sSql & "dtAvisoPrevio)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 18 and continue at Label18.
            sPassos.Push(18)
            GoTo Proximo
        End If

' Reached after ESO_AVISO_PREVIO was created or found to exist.
Label18:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_AVISO_PREVIO_CANC") Then
            sProcesso = "Criando ESO_AVISO_PREVIO_CANC"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_AVISO_PREVIO_CANC ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtCancAvisoPrevio is passed True and is the single column that completes the key;
            ' motivoCancAvisoPrevio is not part of it.
            sSql = sSql & "dtCancAvisoPrevio " & fTpDado(8, 0, True, 0)
            sSql = sSql & "motivoCancAvisoPrevio " & fTpDado(3, 0, False, 0)
            sSql = sSql & "observacao1 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao2 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao3 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "observacao4 " & fTpDado(10, 250, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_AVPRECA "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' The closing parenthesis here ends the key column list only; the column list itself
            ' is closed by the mClasseBD branch that follows.
            sSql = sSql & "dtCancAvisoPrevio)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 19 and continue at Label19.
            sPassos.Push(19)
            GoTo Proximo
        End If

' Reached after ESO_AVISO_PREVIO_CANC was created or found to exist.
Label19:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ATIV_DESEMP") Then
            sProcesso = "Criando ESO_ATIV_DESEMP"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ATIV_DESEMP ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            ' dtAltAtivDesemp is passed True and is the one column added to the five shared
            ' leading key columns.
            sSql = sSql & "dtAltAtivDesemp " & fTpDado(8, 0, True, 0)
            ' CodCargo is built with 8 as the second argument here, while the codCargo column of
            ' ESO_ACID_TRABALHO uses 30.
            sSql = sSql & "CodCargo " & fTpDado(10, 8, False, 0)
            sSql = sSql & "DenCargo " & fTpDado(10, 70, False, 0)
            sSql = sSql & "CodFuncao " & fTpDado(4, 0, False, 0)
            sSql = sSql & "DenFuncao " & fTpDado(10, 70, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ATVDES "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' ESO_ATIV_DESEMP_SEQL below starts its key with these same six columns.
            sSql = sSql & "dtAltAtivDesemp)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 20 and continue at Label20.
            sPassos.Push(20)
            GoTo Proximo
        End If

' Reached after ESO_ATIV_DESEMP was created or found to exist.
Label20:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ATIV_DESEMP_SEQL") Then
            sProcesso = "Criando ESO_ATIV_DESEMP_SEQL"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ATIV_DESEMP_SEQL ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "dtAltAtivDesemp " & fTpDado(8, 0, True, 0)
            ' nroSeql is passed True and is the column that extends ESO_ATIV_DESEMP's key; it lets
            ' several rows share one dtAltAtivDesemp.
            sSql = sSql & "nroSeql " & fTpDado(3, 0, True, 0)
            ' descAtivDesemp is passed True although it is not a key column, so the pattern of
            ' True marking key columns does not hold in this table.
            sSql = sSql & "descAtivDesemp " & fTpDado(10, 255, True, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_ATVDESNR "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' For one ESO_ATIV_DESEMP key value, rows are numbered by nroSeql; a repeated number
            ' is rejected.
            sSql = sSql & "dtAltAtivDesemp, nroSeql)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 21 and continue at Label21.
            sPassos.Push(21)
            GoTo Proximo
        End If

' Reached after ESO_ATIV_DESEMP_SEQL was created or found to exist.
Label21:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_ATIV_LOTACAO_CARGO") Then
            ' This table follows a different layout from the rest: every column carries the elc
            ' prefix, and there are no DataGeracao, HoraGeracao, chvIdentificacao or
            ' ChaveAlteracao columns.
            sProcesso = "Criando ESO_ATIV_LOTACAO_CARGO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_ATIV_LOTACAO_CARGO ("
            ' The first five columns, elcNroEstacao through elcDataOcorrencia, are passed True and
            ' form the whole key; every column after them is passed False.
            sSql = sSql & "elcNroEstacao " & fTpDado(4, 0, True, 0)
            sSql = sSql & "elcCodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "elcNroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "elcCodPessoa " & fTpDado(4, 0, True, 0)
            sSql = sSql & "elcDataOcorrencia " & fTpDado(8, 0, True, 0)
            sSql = sSql & "elcOrigemLot " & fTpDado(3, 0, False, 0)
            sSql = sSql & "elcCodEmpresaLot " & fTpDado(10, 3, False, 0)
            sSql = sSql & "elcNroFilialLot " & fTpDado(3, 0, False, 0)
            sSql = sSql & "elcCodLotacao " & fTpDado(10, 17, False, 0)
            sSql = sSql & "elcDataEntrada " & fTpDado(8, 0, False, 0)
            sSql = sSql & "elcOrigemSal " & fTpDado(3, 0, False, 0)
            sSql = sSql & "elcCodEmpresaSal " & fTpDado(10, 3, False, 0)
            sSql = sSql & "elcNroFilialSal " & fTpDado(3, 0, False, 0)
            sSql = sSql & "elcCodCargo " & fTpDado(10, 8, False, 0)
            sSql = sSql & "elcDenomCargo " & fTpDado(10, 80, False, 0)
            sSql = sSql & "elcDataAlteracao " & fTpDado(8, 0, False, 0)
            ' elcCodFuncao is the last column fragment, and the Constraint clause is appended
            ' right after it with no separator written here.
            sSql = sSql & "elcCodFuncao " & fTpDado(4, 0, False, 0)

            sSql = sSql & "Constraint PK_ESOATLOTCRG "
            sSql = sSql & "Primary Key(elcNroEstacao, elcCodEmpresa, elcNroFilial, elcCodPessoa, "
            ' Uniqueness is per elcNroEstacao, elcCodEmpresa, elcNroFilial, elcCodPessoa and
            ' elcDataOcorrencia; nothing about lotação or cargo enters the key.
            sSql = sSql & "elcDataOcorrencia)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 22 and continue at Label22.
            sPassos.Push(22)
            GoTo Proximo
        End If

' Reached after ESO_ATIV_LOTACAO_CARGO was created or found to exist.
Label22:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_REINTEGRACAO") Then
            sProcesso = "Criando ESO_REINTEGRACAO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_REINTEGRACAO ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 20, False, 0)
            sSql = sSql & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSql = sSql & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSql = sSql & "matricula " & fTpDado(10, 30, False, 0)
            sSql = sSql & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSql = sSql & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            sSql = sSql & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSql = sSql & "tpReintegracao " & fTpDado(3, 0, False, 0)
            ' nrProcJud and dtEfeito are passed True, but only dtEfeito appears in the key below.
            sSql = sSql & "nrProcJud " & fTpDado(10, 30, True, 0)
            sSql = sSql & "nrLeiAnistia " & fTpDado(10, 30, False, 0)
            sSql = sSql & "dtEfeito " & fTpDado(8, 0, True, 0)
            sSql = sSql & "dtEfeitoRetroativo " & fTpDado(8, 0, False, 0)
            sSql = sSql & "ChaveAlteracao " & fTpDado(10, 250, False, 0)

            sSql = sSql & "Constraint PK_ESO_REINTEGR "
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, "
            ' Five shared leading columns plus dtEfeito; two rows differing only in nrProcJud
            ' would collide.
            sSql = sSql & "dtEfeito)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 23 and continue at Label23.
            sPassos.Push(23)
            GoTo Proximo
        End If

' Reached after ESO_REINTEGRACAO was created or found to exist.
Label23:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_EXCLUSAO_EVENTOS") Then
            ' This table has no chvIdentificacao, CodPessoa or matricula column, and its key uses
            ' only the four leading columns.
            sProcesso = "Criando ESO_EXCLUSAO_EVENTOS"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_EXCLUSAO_EVENTOS ("
            sSql = sSql & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSql = sSql & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSql = sSql & "nrReciboEvento " & fTpDado(10, 20, False, 0)
            ' cpfTrab and nisTrab are built with 15 as the second argument here, where the other
            ' tables in this function use 20 for the same columns.
            sSql = sSql & "cpfTrab " & fTpDado(10, 15, False, 0)
            sSql = sSql & "nisTrab " & fTpDado(10, 15, False, 0)
            ' indApuracao and perApuracao are passed True but are not in this table's key.
            sSql = sSql & "indApuracao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 6, True, 0)

            sSql = sSql & "Constraint PK_ESO_EXCLEVEN "
            ' One row per DataGeracao, HoraGeracao, CodEmpresa and NroFilial; a second row with
            ' the same four values is rejected whatever its other columns hold.
            sSql = sSql & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 24 and continue at Label24.
            sPassos.Push(24)
            GoTo Proximo
        End If

' Reached after ESO_EXCLUSAO_EVENTOS was created or found to exist.
Label24:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_S1380_MENSAL_INF_DESON") Then
            sProcesso = "Criando ESO_S1380_MENSAL_INF_DESON"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1380_MENSAL_INF_DESON ("
            ' From here the tables start with CodEmpresa, Competencia, NroFilial and IdentAbertura
            ' instead of DataGeracao and HoraGeracao; all four are passed True and lead the key.
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "IdentAbertura " & fTpDado(10, 50, True, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            ' indApuracao and perApuracao are passed True and, unlike in ESO_EXCLUSAO_EVENTOS,
            ' both complete the key.
            sSql = sSql & "indApuracao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 6, True, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            ' These columns use 7 as the first argument of fTpDado with 0 as the second, a
            ' combination found only in these later tables.
            sSql = sSql & "recBrutaExp12m " & fTpDado(7, 0, False, 0)
            sSql = sSql & "recBrutaTot12m " & fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrTribRecBruta " & fTpDado(7, 0, False, 0)
            sSql = sSql & "qtdMesesAtiv " & fTpDado(3, 0, False, 0)
            sSql = sSql & "percReducaoLei11774 " & fTpDado(7, 0, False, 0)
            sSql = sSql & "indSubstPatronal " & fTpDado(3, 0, False, 0)
            sSql = sSql & "percAliqPatronal " & fTpDado(7, 0, False, 0)
            ' The Constraint clause follows percAliqPatronal immediately; as elsewhere, the
            ' separator comes from that column's fTpDado result.
            sSql = sSql & "Constraint PK_ESO_S1380 "
            ' Six key columns, every one of them passed True above; the same key is used by
            ' ESO_S1390 and ESO_S1399 below.
            sSql = sSql & "Primary Key(CodEmpresa, Competencia,NroFilial, IdentAbertura, indApuracao,perApuracao)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 25 and continue at Label25.
            sPassos.Push(25)
            GoTo Proximo
        End If

' Reached after ESO_S1380_MENSAL_INF_DESON was created or found to exist.
Label25:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_S1390_MENSAL_ATIV_CONC") Then
            sProcesso = "Criando ESO_S1390_MENSAL_ATIV_CONC"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1390_MENSAL_ATIV_CONC ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "IdentAbertura " & fTpDado(10, 50, True, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "indApuracao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 6, True, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            ' The leading columns up to nrInscricao repeat ESO_S1380's; only the columns from here
            ' on differ.
            sSql = sSql & "recBrutaTotMes " & fTpDado(7, 0, False, 0)
            sSql = sSql & "recBrutaTotAno " & fTpDado(7, 0, False, 0)
            sSql = sSql & "recBrutaAtssMes " & fTpDado(7, 0, False, 0)
            sSql = sSql & "recBrutaAtssAno " & fTpDado(7, 0, False, 0)
            sSql = sSql & "fatorMes " & fTpDado(7, 0, False, 0)
            sSql = sSql & "fator13 " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_ESO_S1390 "
            ' Same six-column key as ESO_S1380, with its own constraint name PK_ESO_S1390.
            sSql = sSql & "Primary Key(CodEmpresa, Competencia,NroFilial, IdentAbertura, indApuracao,perApuracao)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 26 and continue at Label26.
            sPassos.Push(26)
            GoTo Proximo
        End If

' Reached after ESO_S1390_MENSAL_ATIV_CONC was created or found to exist.
Label26:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_S1399_MENSAL_FECHAMENTO") Then
            sProcesso = "Criando ESO_S1399_MENSAL_FECHAMENTO"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1399_MENSAL_FECHAMENTO ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "IdentAbertura " & fTpDado(10, 50, True, 0)
            sSql = sSql & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Exportado " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Evento " & fTpDado(10, 6, False, 0)
            sSql = sSql & "versao " & fTpDado(10, 11, False, 0)
            sSql = sSql & "idEvento " & fTpDado(10, 30, False, 0)
            sSql = sSql & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrRecibo " & fTpDado(10, 15, False, 0)
            sSql = sSql & "indApuracao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 6, True, 0)
            sSql = sSql & "tpAmb " & fTpDado(3, 0, False, 0)
            sSql = sSql & "procEmi " & fTpDado(3, 0, False, 0)
            sSql = sSql & "indSegmento " & fTpDado(3, 0, False, 0)
            sSql = sSql & "verProc " & fTpDado(10, 20, False, 0)
            sSql = sSql & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSql = sSql & "nrInscricao " & fTpDado(10, 20, False, 0)
            ' The columns from evtRemuneracao onward are all built with the same fTpDado
            ' arguments, (10, 1, False, 0).
            sSql = sSql & "evtRemuneracao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtPagamentosDiversos " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtServTomadosCMO " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtServPrestadosCMO " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtServTomadosCOOP " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtServPrestadosCOOP " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtAquisProdRural " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtComercProducao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtRepasseClubeFutebol " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtInfoDesoneracao " & fTpDado(10, 1, False, 0)
            sSql = sSql & "evtReceitaAtivConcomitantes " & fTpDado(10, 1, False, 0)
            sSql = sSql & "Constraint PK_ESO_S1399 "
            ' Same six-column key as ESO_S1380 and ESO_S1390.
            sSql = sSql & "Primary Key(CodEmpresa, Competencia,NroFilial, IdentAbertura, indApuracao,perApuracao)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 27 and continue at Label27.
            sPassos.Push(27)
            GoTo Proximo
        End If

' Reached after ESO_S1399_MENSAL_FECHAMENTO was created or found to exist.
Label27:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_S1310_MENSAL_SERV_TOM_NF") Then
            ' This table drops IdentAbertura and the event-export columns; its key is built from
            ' the apuração columns and the note identifiers instead.
            sProcesso = "Criando ESO_S1310_MENSAL_SERV_TOM_NF"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1310_MENSAL_SERV_TOM_NF ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "indApuracao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 6, True, 0)
            ' InscricaoEmp is passed False and stays out of the key, while InscricaoTom,
            ' cnpjPrestador, serieNF, numDoctoNF and nrItem are passed True and all enter it.
            sSql = sSql & "InscricaoEmp " & fTpDado(10, 20, False, 0)
            sSql = sSql & "InscricaoTom " & fTpDado(10, 20, True, 0)
            sSql = sSql & "cnpjPrestador " & fTpDado(10, 20, True, 0)
            sSql = sSql & "serieNF " & fTpDado(10, 20, True, 0)
            sSql = sSql & "numDoctoNF " & fTpDado(10, 20, True, 0)
            sSql = sSql & "nrItem " & fTpDado(4, 0, True, 0)
            sSql = sSql & "tpServico " & fTpDado(10, 2, False, 0)
            sSql = sSql & "vlrBruto " & fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrBaseRetencao " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_ESO_S1310NF "
            ' Ten key columns: one row per item number within one note, identified by
            ' InscricaoTom, cnpjPrestador, serieNF and numDoctoNF, for one company, competência,
            ' filial and apuração.
            sSql = sSql & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoTom,cnpjPrestador,serieNF,numDoctoNF,nrItem)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' Proximo will pop 28 and continue at Label28.
            sPassos.Push(28)
            GoTo Proximo
        End If

' Reached after ESO_S1310_MENSAL_SERV_TOM_NF was created or found to exist.
Label28:
        'Atualização de Versão
        If Not fSeJaExisteTabela("ESO_S1320_MENSAL_SERV_PREST_NF") Then
            sProcesso = "Criando ESO_S1320_MENSAL_SERV_PREST_NF"
            sSql = "CREATE " & mTableComplemento & " TABLE ESO_S1320_MENSAL_SERV_PREST_NF ("
            sSql = sSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSql = sSql & "Competencia " & fTpDado(4, 0, True, 0)
            sSql = sSql & "NroFilial " & fTpDado(3, 0, True, 0)
            sSql = sSql & "indApuracao " & fTpDado(3, 0, True, 0)
            sSql = sSql & "perApuracao " & fTpDado(10, 6, True, 0)

            sSql = sSql & "InscricaoEmp " & fTpDado(10, 20, False, 0)
            ' Mirrors ESO_S1310 with InscricaoPrest and InscricaoContratante in the places of
            ' InscricaoTom and cnpjPrestador, both passed True and both in the key.
            sSql = sSql & "InscricaoPrest " & fTpDado(10, 20, True, 0)
            sSql = sSql & "InscricaoContratante " & fTpDado(10, 20, True, 0)
            sSql = sSql & "serieNF " & fTpDado(10, 20, True, 0)
            sSql = sSql & "numDoctoNF " & fTpDado(10, 20, True, 0)
            sSql = sSql & "nrItem " & fTpDado(4, 0, True, 0)
            sSql = sSql & "tpServico " & fTpDado(10, 2, False, 0)
            sSql = sSql & "vlrBruto " & fTpDado(7, 0, False, 0)
            sSql = sSql & "vlrBaseRetencao " & fTpDado(7, 0, False, 0)
            sSql = sSql & "Constraint PK_ESO_S1320NF "
            ' Ten key columns, laid out in the same order as ESO_S1310's key.
            sSql = sSql & "Primary Key(CodEmpresa, Competencia,NroFilial, indApuracao,perApuracao,InscricaoPrest,InscricaoContratante,serieNF,numDoctoNF,nrItem)"

            If mClasseBD = 1 Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            ' The last block pushes 29, which Proximo maps to FimCria rather than to another
            ' check, ending the chain.
            sPassos.Push(29)
            GoTo Proximo
        End If

' Reached either from Case 29 after the last table was created or by falling through when
' ESO_S1320_MENSAL_SERV_PREST_NF already existed. The bar is forced to 100 here whatever iCont
' reached, so a run that skipped existing tables still ends at full.
FimCria:
        'Setando o Número de Versão no Sistema
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Sets the success result. A run in which the user chose to continue past errors also ends
        ' here, so it returns the same empty result as an error-free run.
        fSvcPack593C = ""

' Shared exit for the success path and for TrataErro's stop path, so the progress display is ended
' in both cases.
Fim:
        oProg.CR_Termina()
        ' Without this exit, execution would run on into TrataErro and report an error that did
        ' not happen.
        Exit Function

' Entered for any error after the On Error statement; Err still holds the number and description
' at this point.
TrataErro:
        ' The message reads, for example, "(number)-description", then on the next line "Processo:
        ' Criando ESO_ASO", then the full sSql, so the user sees which table failed and the exact
        ' statement text.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSql
        ' On Yes, Resume Next continues with the statement after the one that failed. If the
        ' failure was mHdlADO.Execute in Proximo, the code goes on to extract the name, count the
        ' step, pop the stack and move to the next check, so the rest of the update still runs.
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' On No, the error text becomes the result, letting the caller tell a stopped run from a
        ' completed one.
        fSvcPack593C = sErro
        ' Resume Fim clears the error state and jumps to Fim, so CR_Termina still runs before the
        ' function exits.
        Resume Fim

' Shared executor reached only by GoTo from a block that has just pushed its return number. It
' runs the statement, updates the progress display, and jumps back by popping sPassos.
Proximo:
        ' Receives each statement before mHdlADO executes it.
        AtualizaPostgres(sSql)
        ' Runs the CREATE TABLE on the open connection; a database error here goes straight to
        ' TrataErro with sSql and sProcesso still describing this table.
        mHdlADO.Execute(sSql)

        ' The table name is only extracted, and sSetPermiteStrNula only called, when mClasseBD is
        ' 0; for other values the code goes straight to the progress update.
        If mClasseBD = 0 Then
            ' Every statement built above begins with this exact prefix, so InStr returns 1; the
            ' check against 0 guards the extraction should a statement ever lack it.
            iROrigem = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iROrigem <> 0 Then
                ' Worked example with a prefix of length L and sSql starting "<prefix> ESO_ASO (":
                ' the "(" is at L+10, so Mid starts at 1+L and takes L+10-1-L = 9 characters,
                ' giving " ESO_ASO ". This works because no table name here contains a parenthesis
                ' before the column list opens.
                iRDestino = InStr(sSql, "(")
                ' The name is cut from the end of the matched opening up to that "(", and Trim
                ' removes the surrounding spaces.
                sTabela = Trim(Mid(sSql, iROrigem + Len("CREATE " & mTableComplemento & " TABLE"), iRDestino - iROrigem - Len("CREATE " & mTableComplemento & " TABLE")))

                ' Called once for each newly created table, right after its CREATE succeeded, with
                ' the bare table name.
                Call sSetPermiteStrNula(sTabela)
            End If
        End If

        ' Counts only executed statements, since tables that already existed never reach Proximo.
        iCont = iCont + 1
        ' With dFator at 100/29, the third executed statement shows 3 * 3.448, about 10.34, with
        ' this table's caption.
        iROrigem = oProg.CR_SetProgresso(sProcesso, iCont * dFator)
        ' Runs between statements, after the progress value has been set.
        VB6Methods.DoEvents6()

        ' Reaching Proximo without a recorded return step would leave no place to jump to, so the
        ' code raises error 3 instead, and TrataErro shows it as "(3)".
        If sPassos.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pops the number pushed by the block that just ran. Numbers 1 to 28 map to Label1 through
        ' Label28, the check that follows that block, and 29 maps to FimCria.
        Select Case sPassos.Pop
            Case 1
                GoTo Label1
            Case 2
                GoTo Label2
            Case 3
                GoTo Label3
            Case 4
                GoTo Label4
            Case 5
                GoTo Label5
            Case 6
                GoTo Label6
            Case 7
                GoTo Label7
            Case 8
                GoTo Label8
            Case 9
                GoTo Label9
            Case 10
                GoTo Label10
            Case 11
                GoTo Label11
            Case 12
                GoTo Label12
            Case 13
                GoTo Label13
            Case 14
                GoTo Label14
            Case 15
                GoTo Label15
            Case 16
                GoTo Label16
            Case 17
                GoTo Label17
            Case 18
                GoTo Label18
            Case 19
                GoTo Label19
            Case 20
                GoTo Label20
            Case 21
                GoTo Label21
            Case 22
                GoTo Label22
            Case 23
                GoTo Label23
            Case 24
                GoTo Label24
            Case 25
                GoTo Label25
            Case 26
                GoTo Label26
            Case 27
                GoTo Label27
            Case 28
                GoTo Label28
            Case 29
                ' The last table's push lands here, skipping any further checks and going to the
                ' final progress step.
                GoTo FimCria
        End Select

        ' Reached only if the popped number matches none of the cases above; every push in this
        ' function uses a value from 1 to 29, so the chain normally leaves through FimCria or
        ' TrataErro instead.
        Return fSvcPack593C
    End Function

End Module
