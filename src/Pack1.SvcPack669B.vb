Imports VBLibrary

Partial Module Pack1


    ''' <summary>
    ''' Brings the eSocial tables to the layout this step expects. Each table is handled in two
    ''' steps. First a check drops the table when its layout is outdated. Then a CREATE runs only
    ''' when the table is missing. The drop must come first, or the table is never rebuilt. Every
    ''' check looks at a column that the matching CREATE leaves in the expected state, so a second
    ''' run finds nothing to execute. Returns an empty string on success, or the error text when the
    ''' user chooses to stop after a failure.
    ''' </summary>
    Public Function fSvcPack669B() As String

        ' Criação tabelas do eocial
        On Error GoTo Trata_Erro

        ' sSQL holds the statement MDml runs and the statement the error handler shows. Every step
        ' must set it before its GoTo MDml.
        Dim sSQL As String = ""
        ' P first holds where the CREATE prefix starts in sSQL. MDml then overwrites it with the
        ' value CR_SetProgresso returns. The two uses do not overlap, because the prefix position
        ' is used up before the progress call.
        Dim P As Short
        ' P1 holds the position of the first "(" in sSQL. Each CREATE built here appends that
        ' parenthesis right after the table name, so it marks where the name ends.
        Dim P1 As Short
        ' nContador starts at 0 and rises by one for each statement MDml executes. It counts drops
        ' and creates alike, and never counts a step whose check found nothing to do.
        Dim nContador As Short
        ' Each executed statement moves the progress by 100 / 31, about 3.2258. Example: after 4
        ' statements the bar gets 4 * 3.2258, about 12.9. Skipped steps add nothing, so a run on a
        ' current database may execute few or no statements, and MUpdtVersao then sets 100
        ' directly.
        Dim nNroItens As Double = 100 / 31
        ' Receives the trimmed table name cut out of a CREATE statement in MDml, which passes it
        ' on to sSetPermiteStrNula.
        Dim sTable As String = ""
        ' Built only in Trata_Erro. It is the dialog text and, when the user stops, also the
        ' function's return value.
        Dim sMensagem As String = ""

        ' sMotivo is the progress text and the "Processo" line of the error message. Only the
        ' CREATE steps and the first DROP assign it.
        Dim sMotivo As String = ""

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' VB.NET has no GoSub, so this stack stands in for it. Each step pushes the number of the
        ' label to resume at and jumps to MDml. MDml pops that number and jumps back. Every push
        ' is followed by exactly one pop, so the stack never holds more than one entry.
        Dim PilhaRetorno As New Stack(Of Integer)


        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' This check is the reverse of the others. The table is rebuilt when it still has
        ' indSegmento, because the CREATE below leaves that column out. Dropping it discards its
        ' rows. The three ESO_S1000_TAB_EMPR_* tables are not dropped with it.
        If fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR") Then
            ' The column test runs only inside the existence test, so fSeJaExisteColuna is asked
            ' about ESO_S1000_TAB_EMPREGADOR only when the table is there. A missing table skips
            ' both tests and falls through to MLinha1, where it is created.
            If fSeJaExisteColuna("ESO_S1000_TAB_EMPREGADOR", "indSegmento") Then
                ' The later DROP steps leave sMotivo unchanged. Their progress line and any error
                ' message therefore show the text of the last step that assigned it, or the
                ' initial value when none has.
                sMotivo = "Removendo ESO_S1000_TAB_EMPREGADOR"
                ' A plain DROP TABLE with no existence clause. The two tests around it make sure
                ' the table is there when MDml executes it.
                sSQL = "DROP TABLE ESO_S1000_TAB_EMPREGADOR"
                ' Number n resumes at label MLinha n, and 31 resumes at MUpdtVersao. A new step
                ' needs its own number, its own label and its own Case in MDml, all in the same
                ' order.
                PilhaRetorno.Push(1)
                ' After MDml executes the drop it pops 1 and lands at MLinha1. That step now finds
                ' the table missing and recreates it in the current layout within the same run.
                GoTo MDml
            End If

        End If

' Reached directly or after the drop above, so a dropped table counts as missing here.
MLinha1:
        'Efetua a criação (ESO_S1000_TAB_EMPREGADOR)
        If (Not fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR")) Then
            ' MDml shows this text through CR_SetProgresso once the statement runs. On failure it
            ' appears on the "Processo" line of the error message.
            sMotivo = "Criando ESO_S1000_TAB_EMPREGADOR"
            ' MDml searches for this exact "CREATE " & mTableComplemento & " TABLE" text to
            ' recognise a CREATE. Every CREATE here must be built the same way.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPREGADOR ("
            ' fTpDado's result is appended with nothing between it and the next column name or the
            ' Constraint clause, so its text is all that separates the columns. The third argument
            ' is True for exactly the columns listed in the primary key and False for the rest.
            ' Keep the two in step when a key changes.
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            ' Type code 10 is the one fSvcPack669A names mdChar, a VARCHAR of the size given in
            ' the second argument. HoraGeracao is therefore text of up to 8 characters, while
            ' DataGeracao uses type 8, the date code.
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            ' CodEmpresa is 3 characters of text. NroFilial below is type 3, the small integer
            ' fSvcPack669A calls mdInt. Every event table in this function opens with the same
            ' four generation columns, using the same codes and sizes.
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' Operacao is a one-character key column. The same generation, company and branch can
            ' therefore hold one row for each distinct Operacao value.
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            ' IndExportacao and Exportado are one-character columns outside the key, so changing
            ' them does not touch the row's identity.
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            ' Evento holds up to 6 characters and versao up to 11. Every event table built here
            ' repeats these two sizes.
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            ' idEvento is 50 characters wide in each event table here. ESO_EVENTO_CONTROLE
            ' declares a separate IdEvento of only 2 characters.
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            ' tpAmb and procEmi are type 3 integers with size 0, the same argument pattern
            ' fSvcPack669A uses with mdInt.
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            ' dtIniValidade and dtFimValidade are stored as 7-character text. Columns such as
            ' dtEmissaoCertificado below use the date type 8 instead.
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' nomeRazao, at 115 characters, is the widest name column in this table.
            sSQL = sSQL & "nomeRazao " & fTpDado(10, 115, False, 0)
            sSQL = sSQL & "classTrib " & fTpDado(3, 5, False, 0)
            sSQL = sSQL & "natJuridica " & fTpDado(3, 5, False, 0)
            sSQL = sSQL & "indCooperativa " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indConstrutora " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indDesFolha " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indOptRegEletron " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "multTabRubricas " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrSiafi " & fTpDado(10, 6, False, 0)
            ' fap uses type code 7. The percentage columns of ESO_S1000_TAB_EMPR_ALIQENT and
            ' aliqRatAjustada in S1005 and S1080 use the same code, as do the vr columns
            ' fSvcPack669A adds.
            sSQL = sSQL & "fap " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "tpProcessoFap " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrProcessoFap " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "siglaMin " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nrCertificado " & fTpDado(10, 40, False, 0)
            ' Certificate and publication dates use type 8, the code fSvcPack669A names mdDta, so
            ' they are real date columns unlike the validity text columns.
            sSQL = sSQL & "dtEmissaoCertificado " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtVenctoCertificado " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrProtRenovacao " & fTpDado(10, 40, False, 0)
            sSQL = sSQL & "dtProtRenovacao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtDou " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "pagDou " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nomeContato " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "cpfContato " & fTpDado(10, 15, False, 0)
            sSQL = sSQL & "foneFixoContato " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "foneCelularContato " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "emailContato " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "indAcordoIsencaoMulta " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indSituacaoEspecial " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indSitPF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indRPPS " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "ufEnteFed " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "codMunic " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            ' dtIniNovaValidadeAlt and dtFimNovaValidadeAlt repeat the 7-character text format of
            ' dtIniValidade and dtFimValidade. Every event table built here that has validity
            ' columns has this pair.
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            ' ChaveAlteracao is 250 characters here, in the three S1000 child tables, in S1005 and
            ' in both worker tables. It is 100 in S1010, S1030, S1060, S1070, S1080, S1020, S1050
            ' and S1040.
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            ' Each table uses its own constraint name. Reusing one from another table can fail
            ' where key names must be unique in the schema.
            sSQL = sSQL & "Constraint PK_ESO_S1000 "
            ' The key is the four generation columns plus Operacao, the five columns declared with
            ' True above.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, Operacao)"
            ' With mClasseBD = 1, the USING INDEX clause belongs to the key constraint, so it
            ' comes before the parenthesis that closes the column list. TABLESPACE follows that
            ' parenthesis and applies to the table. Any other value gets only the closing
            ' parenthesis.
            If mClasseBD = 1 Then
                ' This is the same value fSvcPack669A names BASE_ORACLE. gsTSINDEX and gsTSDADOS
                ' are concatenated without quotes, so they must hold bare tablespace names the
                ' database accepts.
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                ' Any other mClasseBD value, 0 included, closes the column list with no storage
                ' clause.
                sSQL = sSQL & ")"
            End If
            ' Pushing 2 makes MDml come back at the next table, not at this CREATE.
            PilhaRetorno.Push(2)
            ' Even on a new database this CREATE goes through MDml, so it counts one progress unit
            ' just as a drop does.
            GoTo MDml
        End If

' ESO_S1000_TAB_EMPR_ALIQENT, _LIMENT and _SHOUSE are created only when missing and never dropped
' here, so an existing copy keeps its layout. Their key is the first four S1000 key columns plus
' NroOcorrencia, with no Operacao, so several rows can share one S1000 generation.
MLinha2:
        'Efetua a criação (ESO_S1000_TAB_EMPR_ALIQENT)
        If (Not fSeJaExisteTabela("ESO_S1000_TAB_EMPR_ALIQENT")) Then
            sMotivo = "Criando ESO_S1000_TAB_EMPR_ALIQENT"
            ' MDml later cuts ESO_S1000_TAB_EMPR_ALIQENT out of this text, taking everything after
            ' the prefix up to the "(" appended here.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPR_ALIQENT ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' NroOcorrencia is a type 3 integer declared True. With it in the key, rows numbered
            ' 1, 2 and 3 under one generation stay distinct.
            sSQL = sSQL & "NroOcorrencia " & fTpDado(3, 0, True, 0)
            ' tpPublAlvo and descSegDif sit outside the key, so two occurrences may repeat the
            ' same values.
            sSQL = sSQL & "tpPublAlvo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "descSegDif " & fTpDado(10, 50, False, 0)
            ' percSeg, percEnte and percSupl use type code 7, the same code as fap in the parent
            ' table.
            sSQL = sSQL & "percSeg " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "percEnte " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "percSupl " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            ' PK_ESO_S1000_AL extends the parent's PK_ESO_S1000 name with a suffix. The other two
            ' child tables use _LI and _SH.
            sSQL = sSQL & "Constraint PK_ESO_S1000_AL "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, NroOcorrencia)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha3, the LIMENT check. This happens after a successful CREATE and
            ' also after a failed one that the user chose to continue past.
            PilhaRetorno.Push(3)
            GoTo MDml
        End If

' Reached after ALIQENT was just created, or directly when it already existed.
MLinha3:
        'Efetua a criação (ESO_S1000_TAB_EMPR_LIMENT)
        If (Not fSeJaExisteTabela("ESO_S1000_TAB_EMPR_LIMENT")) Then
            ' Progress and error text for the LIMENT CREATE.
            sMotivo = "Criando ESO_S1000_TAB_EMPR_LIMENT"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPR_LIMENT ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NroOcorrencia " & fTpDado(3, 0, True, 0)
            ' ideSubteto and idMaior are type 3 integers. valsubteto uses type code 7.
            sSQL = sSQL & "ideSubteto " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "valsubteto " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "idMaior " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            ' PK_ESO_S1000_LI has the same five key columns as its two sibling tables.
            sSQL = sSQL & "Constraint PK_ESO_S1000_LI "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, NroOcorrencia)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha4, the SHOUSE check.
            PilhaRetorno.Push(4)
            GoTo MDml
        End If

' Reached after LIMENT was just created, or directly when it already existed.
MLinha4:
        'Efetua a criação (ESO_S1000_TAB_EMPR_SHOUSE)
        If (Not fSeJaExisteTabela("ESO_S1000_TAB_EMPR_SHOUSE")) Then
            sMotivo = "Criando ESO_S1000_TAB_EMPR_SHOUSE"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1000_TAB_EMPR_SHOUSE ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NroOcorrencia " & fTpDado(3, 0, True, 0)
            ' cnpjSoftwareHouse is 20-character text. The name, contact, telephone and e-mail
            ' columns that follow are text of 80, 80, 20 and 80 characters, all outside the key.
            sSQL = sSQL & "cnpjSoftwareHouse " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeRazaoSH " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nomeContatoSH " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "telefoneSH " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "emailSH " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1000_SH "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, NroOcorrencia)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha5, the layout check of the S1005 pair.
            PilhaRetorno.Push(5)
            GoTo MDml
        End If

' From here on most tables follow one pattern. An existence test guards a column test, a drop
' pushes the number of the CREATE label, and the CREATE check then runs whether or not the drop
' happened.
MLinha5:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then
            ' Rebuilt when tpCaepf is missing; the CREATE below includes it.
            If (Not fSeJaExisteColuna("ESO_S1005_TAB_ESTABELECIMENTO", "tpCaepf")) Then
                ' The layout test alone decides the drop. No rows are copied first, so existing
                ' S1005 rows are lost when the table is rebuilt.
                sSQL = "DROP TABLE ESO_S1005_TAB_ESTABELECIMENTO"
                ' MDml comes back at MLinha6, which now finds the table gone and recreates it in
                ' the same run.
                PilhaRetorno.Push(6)
                GoTo MDml
            End If
        End If

' Reached after the drop, or directly when the table was missing or already had tpCaepf.
MLinha6:
        'Efetua a criação (ESO_S1005_TAB_ESTABELECIMENTO)
        If (Not fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO")) Then
            ' Progress and error text for the S1005 CREATE.
            sMotivo = "Criando ESO_S1005_TAB_ESTABELECIMENTO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1005_TAB_ESTABELECIMENTO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' IdentEstabelecimento (15 characters) and idChvEstabelecimento (20 characters) are
            ' text columns declared True for the key.
            sSQL = sSQL & "IdentEstabelecimento " & fTpDado(10, 15, True, 0)
            sSQL = sSQL & "idChvEstabelecimento " & fTpDado(10, 20, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            ' indSegmento is part of this layout. Only ESO_S1000_TAB_EMPREGADOR is tested for that
            ' column, so having it here never triggers a rebuild.
            sSQL = sSQL & "indSegmento " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "tpInscEstab " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrInscEstab " & fTpDado(10, 20, False, 0)
            ' CodGPS is a type 3 integer and DenominacaoGPS is 60-character text.
            ' ESO_S1080_TAB_OPERPORTUARIO declares the same pair with the same codes.
            sSQL = sSQL & "CodGPS " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DenominacaoGPS " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "fpas " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "codTerceiros " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "cnaePreponderante " & fTpDado(10, 10, False, 0)
            ' aliqRat is a type 3 integer, while fap and aliqRatAjustada use type code 7. S1080
            ' repeats these three columns.
            sSQL = sSQL & "aliqRat " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "fap " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "aliqRatAjustada " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "indSubstPatronalObra " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "tpProcAdmJudRat " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrProcAdmJudRat " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpProcAdmJudFap " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrProcAdmJudFap " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            ' tpCaepf is the column the check before MLinha6 looks for. Once this CREATE has run,
            ' later runs skip the drop and keep the rows.
            sSQL = sSQL & "tpCaepf " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1005 "
            ' One row per generation time, company, branch, establishment identifier pair and
            ' operation.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentEstabelecimento, idChvEstabelecimento,Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha7, the ESO_EVENTO_CONTROLE check.
            PilhaRetorno.Push(7)
            GoTo MDml
        End If

' This table has its own key, without the generation columns shared by the event tables. NrSeql is
' the only column left out of that key. It is created only when missing and never dropped here.
MLinha7:
        'Efetua a criação (ESO_EVENTO_CONTROLE)
        If (Not fSeJaExisteTabela("ESO_EVENTO_CONTROLE")) Then
            ' Progress and error text for the control table CREATE.
            sMotivo = "Criando ESO_EVENTO_CONTROLE"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_EVENTO_CONTROLE ("
            ' IdEvento is 2-character text, TpInscr a type 3 integer and NrInscr 14-character
            ' text, all three declared True for the key.
            sSQL = sSQL & "IdEvento " & fTpDado(10, 2, True, 0)
            sSQL = sSQL & "TpInscr " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "NrInscr " & fTpDado(10, 14, True, 0)
            ' DtEvento (8 characters) and HrEvento (6 characters) are text columns, not type 8
            ' dates, and both belong to the key.
            sSQL = sSQL & "DtEvento " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "HrEvento " & fTpDado(10, 6, True, 0)
            ' NrSeql uses type code 4. CodPessoa in the worker tables uses the same code, as does
            ' the Competencia column in fSvcPack669A.
            sSQL = sSQL & "NrSeql " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "Constraint PK_EVTCTRL "
            sSQL = sSQL & "Primary Key(IdEvento, TpInscr, NrInscr, DtEvento, HrEvento)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha8, the layout check for S1010.
            PilhaRetorno.Push(8)
            GoTo MDml
        End If

' Reached after the control table was created, or directly when it already existed.
MLinha8:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then
            ' Rebuilt when nroRecibo is missing. The same column marks the current layout for
            ' S1030, S1060, S1070, S1080, S1020 and S1050, and each of their CREATE statements
            ' includes it.
            If (Not fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "nroRecibo")) Then
                ' Rebuilding discards the existing S1010 rows. No copy is made before the drop.
                sSQL = "DROP TABLE ESO_S1010_TAB_RUBRICA"
                ' Returns at MLinha9, which recreates the table because it is now missing.
                PilhaRetorno.Push(9)
                GoTo MDml
            End If
        End If

MLinha9:
        'Efetua a criação (ESO_S1010_TAB_RUBRICA)
        If (Not fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA")) Then
            ' Progress and error text for the S1010 CREATE.
            sMotivo = "Criando ESO_S1010_TAB_RUBRICA"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1010_TAB_RUBRICA ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' CodRubrica is a type 3 integer. The matching key columns codCargo, codJornada and
            ' CodGratificacao in the other tables are 30-character text.
            sSQL = sSQL & "CodRubrica " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indSegmento " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' ideTabRubr is 20-character text outside the key, and descRubrica holds up to 100
            ' characters.
            sSQL = sSQL & "ideTabRubr " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "descRubrica " & fTpDado(10, 100, False, 0)
            ' natRubrica and the four codIncid columns are type 3 integers. The matching
            ' tpProcesso columns further down are one-character text, and the nrProcesso columns
            ' are 50 characters.
            sSQL = sSQL & "natRubrica " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indProvDesc " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "codIncidCP " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codIncidIRRF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codIncidFGTS " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "codIncidSIND " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "repDSR " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "repDecTerceiro " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "repFerias " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "repRescisao " & fTpDado(10, 1, False, 0)
            ' fatorRubrica uses type code 7, the same code as the other numeric factor and
            ' percentage columns in this function.
            sSQL = sSQL & "fatorRubrica " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "observacao " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "tpProcessoCP " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrProcessoCP " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "extDecisaoCP " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "tpProcessoIRRF " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrProcessoIRRF " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpProcessoFGTS " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrProcessoFGTS " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpProcessoSIND " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrProcessoSIND " & fTpDado(10, 50, False, 0)
            ' nroRecibo is the column the check before MLinha9 tests. After this CREATE a later
            ' run keeps the table.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1010 "
            ' CodRubrica and Operacao extend the shared generation key, so one code can appear
            ' once per operation in a generation.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodRubrica, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha10, the layout check for S1030.
            PilhaRetorno.Push(10)
            GoTo MDml
        End If

' Reached after S1010 was created, or directly when it already had nroRecibo.
MLinha10:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1030_TAB_CARGO") Then
            If (Not fSeJaExisteColuna("ESO_S1030_TAB_CARGO", "nroRecibo")) Then
                ' Rebuilding discards the existing S1030 rows.
                sSQL = "DROP TABLE ESO_S1030_TAB_CARGO"
                ' Returns at MLinha11, which recreates the table.
                PilhaRetorno.Push(11)
                GoTo MDml
            End If
        End If

MLinha11:
        'Efetua a criação (ESO_S1030_TAB_CARGO)
        If (Not fSeJaExisteTabela("ESO_S1030_TAB_CARGO")) Then
            ' Progress and error text for the S1030 CREATE.
            sMotivo = "Criando ESO_S1030_TAB_CARGO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1030_TAB_CARGO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' codCargo is 30-character text declared True. The worker table also has a codCargo of
            ' the same size, outside its key.
            sSQL = sSQL & "codCargo " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indSegmento " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "descCargo " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "codCBO " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            ' acumCargo and contagemEsp are type 3 integers, dedicExcl is one character, nrLei is
            ' 20 characters and dtLei uses the date type 8.
            sSQL = sSQL & "acumCargo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "contagemEsp " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dedicExcl " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrLei " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtLei " & fTpDado(8, 0, False, 0)
            ' sitCargo is a type 3 integer outside the key.
            sSQL = sSQL & "sitCargo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1030 "
            ' The key names CodCargo while the column is created as codCargo. This matches only
            ' because unquoted identifiers ignore case. The same holds for ChvIdentificacao in the
            ' worker tables.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodCargo, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha12, the layout check for S1060.
            PilhaRetorno.Push(12)
            GoTo MDml
        End If

' Reached after S1030 was created, or directly when it already had nroRecibo.
MLinha12:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then
            If (Not fSeJaExisteColuna("ESO_S1060_TAB_AMB_TRABALHO", "nroRecibo")) Then
                ' Rebuilding discards the existing S1060 rows.
                sSQL = "DROP TABLE ESO_S1060_TAB_AMB_TRABALHO"
                ' Returns at MLinha13, which recreates the table.
                PilhaRetorno.Push(13)
                GoTo MDml
            End If
        End If

MLinha13:
        'Efetua a criação (ESO_S1060_TAB_AMB_TRABALHO)
        If (Not fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO")) Then
            ' Progress and error text for the S1060 CREATE.
            sMotivo = "Criando ESO_S1060_TAB_AMB_TRABALHO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1060_TAB_AMB_TRABALHO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' CodAmbiente (50 characters) and IdentAmbiente (20 characters) are text key columns.
            sSQL = sSQL & "CodAmbiente " & fTpDado(10, 50, True, 0)
            sSQL = sSQL & "IdentAmbiente " & fTpDado(10, 20, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' tpInscAmbiente is a type 3 integer here. The tpInscEstab columns in S1005 and S1020
            ' are one-character text instead.
            sSQL = sSQL & "tpInscAmbiente " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscAmbiente " & fTpDado(10, 20, False, 0)
            ' DescrAmbiente, at 200 characters, is the widest text column in this table.
            sSQL = sSQL & "DescrAmbiente " & fTpDado(10, 200, False, 0)
            sSQL = sSQL & "localAmbiente " & fTpDado(3, 0, False, 0)
            ' codFatorRisco is part of the key below, so it is created with True, unlike the other
            ' risk columns.
            sSQL = sSQL & "codFatorRisco " & fTpDado(10, 20, True, 0)
            ' UtilizaEPC, CodGrupoRisco and CodRisco are type 3 integers outside the key, so each
            ' risk-factor row carries one value of each.
            sSQL = sSQL & "UtilizaEPC " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodGrupoRisco " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "CodRisco " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DenominacaoRisco " & fTpDado(10, 80, False, 0)
            ' nroRecibo is the column the check before MLinha13 tests.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1060 "
            ' With codFatorRisco in the key, one environment and operation holds one row per risk
            ' factor.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodAmbiente, IdentAmbiente,Operacao,codFatorRisco)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha14, the layout check for S1070.
            PilhaRetorno.Push(14)
            GoTo MDml
        End If

' Reached after S1060 was created, or directly when it already had nroRecibo.
MLinha14:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            If (Not fSeJaExisteColuna("ESO_S1070_TAB_PROCESSO", "nroRecibo")) Then
                ' Rebuilding discards the existing S1070 rows.
                sSQL = "DROP TABLE ESO_S1070_TAB_PROCESSO"
                ' Returns at MLinha15, which recreates the table.
                PilhaRetorno.Push(15)
                GoTo MDml
            End If
        End If

MLinha15:
        'Efetua a criação (ESO_S1070_TAB_PROCESSO)
        If (Not fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO")) Then
            ' Progress and error text for the S1070 CREATE.
            sMotivo = "Criando ESO_S1070_TAB_PROCESSO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1070_TAB_PROCESSO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' IdentProcesso (51 characters) and idChvProcesso (20 characters) are text key
            ' columns.
            sSQL = sSQL & "IdentProcesso " & fTpDado(10, 51, True, 0)
            sSQL = sSQL & "idChvProcesso " & fTpDado(10, 20, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' tpProcesso is one character, nrProcesso 50 and indSusp 5, all text outside the key.
            sSQL = sSQL & "tpProcesso " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrProcesso " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "indSusp " & fTpDado(10, 5, False, 0)
            ' dtDecisao uses the date type 8, while the validity columns of this table stay
            ' 7-character text.
            sSQL = sSQL & "dtDecisao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "indDeposito " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ufVara " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "codMunicipio " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "idVara " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "indAuditoria " & fTpDado(3, 0, False, 0)
            ' nroRecibo is the column the check before MLinha15 tests.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1070 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentProcesso, idChvProcesso, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha16, the layout check for S1080.
            PilhaRetorno.Push(16)
            GoTo MDml
        End If

' Reached after S1070 was created, or directly when it already had nroRecibo.
MLinha16:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1080_TAB_OPERPORTUARIO") Then
            If (Not fSeJaExisteColuna("ESO_S1080_TAB_OPERPORTUARIO", "nroRecibo")) Then
                ' Rebuilding discards the existing S1080 rows.
                sSQL = "DROP TABLE ESO_S1080_TAB_OPERPORTUARIO"
                ' Returns at MLinha17, which recreates the table.
                PilhaRetorno.Push(17)
                GoTo MDml
            End If
        End If

MLinha17:
        'Efetua a criação (ESO_S1080_TAB_OPERPORTUARIO)
        If (Not fSeJaExisteTabela("ESO_S1080_TAB_OPERPORTUARIO")) Then
            ' Progress and error text for the S1080 CREATE.
            sMotivo = "Criando ESO_S1080_TAB_OPERPORTUARIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1080_TAB_OPERPORTUARIO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' IdentOperPortuario is 15-character text declared True for the key.
            sSQL = sSQL & "IdentOperPortuario " & fTpDado(10, 15, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' nrInscOperPortuario is 20-character text outside the key.
            sSQL = sSQL & "nrInscOperPortuario " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodGPS " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "DenominacaoGPS " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "aliqRat " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "fap " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "aliqRatAjustada " & fTpDado(7, 0, False, 0)
            ' nroRecibo is the column the check before MLinha17 tests.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1080 "
            ' IdentOperPortuario and Operacao extend the shared generation key.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, IdentOperPortuario, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha18, the layout check for S1020.
            PilhaRetorno.Push(18)
            GoTo MDml
        End If

' Reached after S1080 was created, or directly when it already had nroRecibo.
MLinha18:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then
            If (Not fSeJaExisteColuna("ESO_S1020_TAB_LOTACAO", "nroRecibo")) Then
                ' Rebuilding discards the existing S1020 rows.
                sSQL = "DROP TABLE ESO_S1020_TAB_LOTACAO"
                ' Returns at MLinha19, which recreates the table.
                PilhaRetorno.Push(19)
                GoTo MDml
            End If
        End If

MLinha19:
        'Efetua a criação (ESO_S1020_TAB_LOTACAO)
        If (Not fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO")) Then
            ' Progress and error text for the S1020 CREATE.
            sMotivo = "Criando ESO_S1020_TAB_LOTACAO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1020_TAB_LOTACAO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' codLotacao (30 characters) and idChvLotacao (17 characters) are text key columns.
            sSQL = sSQL & "codLotacao " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "idChvLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' tpLotacao is a type 3 integer. tpInscEstab below is one-character text, and
            ' nrInscEstab is 20 characters.
            sSQL = sSQL & "tpLotacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "tpInscEstab " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrInscEstab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "fpas " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "codTerceiros " & fTpDado(10, 7, False, 0)
            ' codProcJudTerc holds 4 characters and nrProcJud 20.
            sSQL = sSQL & "codProcJudTerc " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "nrProcJud " & fTpDado(10, 20, False, 0)
            ' The contractor and owner pairs each hold a one-character type and a 20-character
            ' number, both outside the key.
            sSQL = sSQL & "tpInscContratante " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrInscContratante " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscProprietario " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nrInscProprietario " & fTpDado(10, 20, False, 0)
            ' nroRecibo is the column the check before MLinha19 tests.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1020 "
            ' The key holds both codLotacao and idChvLotacao, so one code can appear under
            ' different key values.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codLotacao, idChvLotacao, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha20, the layout check for S1050.
            PilhaRetorno.Push(20)
            GoTo MDml
        End If

' Reached after S1020 was created, or directly when it already had nroRecibo.
MLinha20:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_S1050_TAB_HORARIO") Then
            If (Not fSeJaExisteColuna("ESO_S1050_TAB_HORARIO", "nroRecibo")) Then
                ' Rebuilding discards the existing S1050 rows.
                sSQL = "DROP TABLE ESO_S1050_TAB_HORARIO"
                ' Returns at MLinha21, which recreates the table.
                PilhaRetorno.Push(21)
                GoTo MDml
            End If
        End If

MLinha21:
        'Efetua a criação (ESO_S1050_TAB_HORARIO)
        If (Not fSeJaExisteTabela("ESO_S1050_TAB_HORARIO")) Then
            ' Progress and error text for the S1050 CREATE.
            sMotivo = "Criando ESO_S1050_TAB_HORARIO"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1050_TAB_HORARIO ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' codJornada is 30-character text declared True, the same size as the eight codJornada
            ' columns in ESO_CAD_TRABALHADOR.
            sSQL = sSQL & "codJornada " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "descJornada " & fTpDado(10, 100, False, 0)
            ' CodHorario is 8-character text outside the key, so each schedule row carries a
            ' single CodHorario value.
            sSQL = sSQL & "CodHorario " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "descHorario " & fTpDado(10, 100, False, 0)
            ' horaEntrada and horaSaida are 4-character text, and durJornada is a type 3 integer.
            sSQL = sSQL & "horaEntrada " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "horaSaida " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "durJornada " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "perhorflexivel " & fTpDado(10, 1, False, 0)
            ' The base interval group has a type 3 type, a type 3 duration and 4-character start
            ' and end times. The ten numbered groups below repeat this shape.
            sSQL = sSQL & "tpIntervalo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervalo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervalo " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervalo " & fTpDado(10, 4, False, 0)
            ' Each group from Ad1 to Ad10 adds four columns, so the ten groups make 40 columns in
            ' all. An eleventh group would need four more lines of the same pattern and no change
            ' to the key.
            sSQL = sSQL & "tpIntervaloAd1 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd1 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd1 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd1 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd2 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd2 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd2 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd2 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd3 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd3 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd3 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd3 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd4 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd4 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd4 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd4 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd5 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd5 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd5 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd5 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd6 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd6 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd6 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd6 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd7 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd7 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd7 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd7 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd8 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd8 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd8 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd8 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd9 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd9 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd9 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd9 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "tpIntervaloAd10 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "durIntervaloAd10 " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "inicioIntervaloAd10 " & fTpDado(10, 4, False, 0)
            sSQL = sSQL & "terminoIntervaloAd10 " & fTpDado(10, 4, False, 0)
            ' nroRecibo is the column the check before MLinha21 tests.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1050 "
            ' The ten additional interval groups are outside the key. A schedule is identified by
            ' codJornada and Operacao within a generation.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, codJornada, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha22, the S1040 check.
            PilhaRetorno.Push(22)
            GoTo MDml
        End If

' Created only when missing and never dropped here, so an existing ESO_S1040_TAB_FUNCAOCC keeps
' its layout.
MLinha22:
        'Efetua a criação (ESO_S1040_TAB_FUNCAOCC)
        If (Not fSeJaExisteTabela("ESO_S1040_TAB_FUNCAOCC")) Then
            ' Progress and error text for the S1040 CREATE.
            sMotivo = "Criando ESO_S1040_TAB_FUNCAOCC"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1040_TAB_FUNCAOCC ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' CodGratificacao is 30-character text declared True for the key.
            sSQL = sSQL & "CodGratificacao " & fTpDado(10, 30, True, 0)
            sSQL = sSQL & "Operacao " & fTpDado(10, 1, True, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtIniValidade " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimValidade " & fTpDado(10, 7, False, 0)
            ' descFuncao (100 characters) and codCBO (10 characters) have the same sizes as
            ' descCargo and codCBO in S1030.
            sSQL = sSQL & "descFuncao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "codCBO " & fTpDado(10, 10, False, 0)
            ' This table has nroRecibo like the rebuilt tables, but no layout check reads it.
            sSQL = sSQL & "nroRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtIniNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "dtFimNovaValidadeAlt " & fTpDado(10, 7, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "Constraint PK_ESO_S1040 "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, CodGratificacao, Operacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha23, the PARAMETRO_ESOCIAL_GLOBAL check.
            PilhaRetorno.Push(23)
            GoTo MDml
        End If

' Created only when missing and never dropped here. The key is parGloNroSequencial alone, so each
' sequence number holds one parameter row.
MLinha23:
        'Efetua a criação (PARAMETRO_ESOCIAL_GLOBAL)
        If (Not fSeJaExisteTabela("PARAMETRO_ESOCIAL_GLOBAL")) Then
            ' fSvcPack669A builds this table with the same column types, sizes and constraint
            ' name. Whichever pack runs first creates it, and the other finds it present and
            ' skips.
            sMotivo = "Criando PARAMETRO_ESOCIAL_GLOBAL"
            sSQL = "CREATE " & mTableComplemento & " TABLE PARAMETRO_ESOCIAL_GLOBAL ("
            sSQL = sSQL & "parGloNroSequencial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "parGloNomeParametro " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "parGloConteudoParam " & fTpDado(10, 250, False, 0)
            sSQL = sSQL & "parGloConteudoData " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "parGloConteudoValorInt " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "parGloConteudoValorDbl " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_PARESGLOBAL "
            sSQL = sSQL & "Primary Key(parGloNroSequencial)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha24, the layout check for ESO_CAD_TRABALHADOR.
            PilhaRetorno.Push(24)
            GoTo MDml
        End If

' Reached after PARAMETRO_ESOCIAL_GLOBAL was created, or directly when it already existed.
MLinha24:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then
            ' Rebuilt when CodMotAfast is missing; the CREATE below includes it. Dropping this
            ' table leaves ESO_CAD_TRABALHADOR_DEP in place, since that table has its own check.
            If (Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "CodMotAfast")) Then
                ' Rebuilding discards the existing worker rows. No copy is made before the drop.
                sSQL = "DROP TABLE ESO_CAD_TRABALHADOR"
                ' Returns at MLinha25, which recreates the table.
                PilhaRetorno.Push(25)
                GoTo MDml
            End If
        End If

MLinha25:
        'Efetua a criação (ESO_CAD_TRABALHADOR)
        If (Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR")) Then
            ' Progress and error text for the worker table CREATE.
            sMotivo = "Criando ESO_CAD_TRABALHADOR"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR ("
            ' This table has no Operacao column, so its key ends with the worker key instead of an
            ' operation.
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' cpfTrab and nisTrab are 20-character text and CodPessoa uses type code 4. The
            ' dependant table repeats all three with the same codes.
            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            ' chvIdentificacao is the worker column in the key. cpfTrab, nisTrab, CodPessoa and
            ' matricula are not part of it.
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            ' ESTipoCategoria and ESTipoVinculo are type 3 integers.
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(3, 0, False, 0)
            ' The generation interval and DtGeracao use the date type 8, unlike the 7-character
            ' validity text of the event tables.
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "DtGeracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(10, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(10, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(10, 50, False, 0)
            ' indRetificacao is a type 3 integer. The receipt column here is named nrRecibo, not
            ' nroRecibo as in the event tables, and this table's layout check tests CodMotAfast
            ' instead.
            sSQL = sSQL & "indRetificacao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(10, 20, False, 0)
            ' nomeTrab, nomeMae and nomePai are each 80 characters.
            sSQL = sSQL & "nomeTrab " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "DtAlteracao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "sexo " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "racaCor " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "estadoCivil " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "grauInstrucao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtNascto " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "codMunicipioNascto " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ufNascto " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "paisNascto " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "paisNacionalidade " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "nomeMae " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nomePai " & fTpDado(10, 80, False, 0)
            ' nrCtps and serieCtps are 15-character text, and ufCtps holds 2 characters.
            sSQL = sSQL & "nrCtps " & fTpDado(10, 15, False, 0)
            sSQL = sSQL & "serieCtps " & fTpDado(10, 15, False, 0)
            sSQL = sSQL & "ufCtps " & fTpDado(10, 2, False, 0)
            ' Each identity document group holds a 20-character number and a 30-character issuer,
            ' with its dates in type 8. The OC group adds dtValidadeOC.
            sSQL = sSQL & "nrRIC " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "orgaoEmissorRIC " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dtExpedicaoRIC " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrRG " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "orgaoEmissorRG " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dtExpedicaoRG " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrRNE " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "orgaoEmissorRNE " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dtExpedicaoRNE " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrOC " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "orgaoEmissorOC " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dtExpedicaoOC " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtValidadeOC " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrCNH " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtExpedicaoCNH " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "ufCNH " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "dtValidadeCNH " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtPriHab " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "categoriaCNH " & fTpDado(10, 2, False, 0)
            ' The EndBR address group uses 10, 80, 20, 30, 60, 8, 10 and 2 characters for type,
            ' street, number, complement, district, postal code, municipality and state.
            sSQL = sSQL & "tpLogradouroEndBR " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "descLogradouroEndBR " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nrLogradouroEndBR " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "complementoEndBR " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "bairroEndBR " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "cepEndBR " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "codMunicipioEndBR " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ufEndBR " & fTpDado(10, 2, False, 0)
            ' The EndExt address group has its own country, street, number, complement, district,
            ' city and postal code columns, all text.
            sSQL = sSQL & "paisResidenciaEndExt " & fTpDado(10, 5, False, 0)
            sSQL = sSQL & "descLogradouroEndExt " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nrLogradouroEndExt " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "complementoEndExt " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "bairroEndExt " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "nomeCidadeEndExt " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "codPostalEndExt " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtChegadaEstrang " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "classTrabEstrang " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "casadoBrEstrang " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "filhosBrEstrang " & fTpDado(10, 1, False, 0)
            ' The six deficiency columns are one character each, and ObservacaoInfoDefic holds up
            ' to 255.
            sSQL = sSQL & "defMotoraInfoDefic " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "defVisualInfoDefic " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "defAuditivaInfoDefic " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "defMentalInfoDefic " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "defIntelectualInfoDefic " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "reabilitacaoInfoDefic " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "ObservacaoInfoDefic " & fTpDado(10, 255, False, 0)
            sSQL = sSQL & "trabAposentado " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "fonePrincipalContato " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "foneAlternativoContato " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "emaiPrincipalContato " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "emaiAlternativoContato " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "tpRegimeTrab " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "tpRegimePrev " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrRecINfPrelim " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "dtAdmissao " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "tpAdmissao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indAdmissao " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "indPrimeiroEmprego " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "tpRegimeJor " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "natAtividade " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "mesDataBase " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "cnpjSindCategProf " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "optanteFGTS " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtOpcaoFGTS " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "motivoContratacaoTemp " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "tpInscrAlocTemp " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscrAlocTemp " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "cpfTrabSubstituidoTemp " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "matricTrabSubstituidoTemp " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "indProvimEstat " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "tpProvEstat " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtNomeacaoEstat " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtPosseEstat " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtExercicioEstat " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "codCargo " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codFuncao " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(10, 3, False, 0)
            ' vlrSalFixo uses type code 7, and unidSalFixo is a type 3 integer.
            sSQL = sSQL & "vlrSalFixo " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "unidSalFixo " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "descSalVariavel " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "tpContrato " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dtTermino " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "tpInscricaoLocTrab " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "nrInscricaoLocTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "tpLogradLocTrabDom " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "dscLogradLocTrabDom " & fTpDado(10, 100, False, 0)
            sSQL = sSQL & "nrLogradLocTrabDom " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "complementoLocTrabDom " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "bairroLocTrabDom " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "cepLocTrabDom " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "codMunicLocTrabDom " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ufLocTrabDom " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "qtdHorasTF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "tpJornadaTF " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "dsctpJornadaTF " & fTpDado(10, 100, False, 0)
            ' Eight 30-character schedule codes, one for each weekday plus one for variable days,
            ' all outside the key.
            sSQL = sSQL & "codJornadaSegTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaTerTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaQuaTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaQuiTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaSexTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaSabTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaDomTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "codJornadaDiaVarTFix " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "cnpjSindTrabalhador " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nrProcJudAlvJud " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "cnpjEmpregadorAnterior " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtInicioVinculoEmprAnterior " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "matriculaEmpregadorAnterior " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "observacaoEmprAnterior " & fTpDado(10, 255, False, 0)
            ' CodMotAfast is 2-character text and is the column the check before MLinha25 tests.
            ' Once this CREATE runs, later runs keep the table.
            sSQL = sSQL & "CodMotAfast " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "dtIniAfast " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtDeslig " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "dtAsoAdm " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "nrCrmAso " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ufCrmAso " & fTpDado(10, 2, False, 0)
            ' The TSVDS and cedente groups repeat the category (3), CNPJ (20), registration (30)
            ' and admission date (type 8) pattern.
            sSQL = sSQL & "codCategOrigemTSVDS " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "cnpjOrigemTSVDS " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "dtAdmissaoOrigemTSVDS " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "matricOrigemTSVDS " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "categOrigemCedente " & fTpDado(10, 3, False, 0)
            sSQL = sSQL & "cnpjCedente " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "matriculaCedente " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "dtAdmissaoCedente " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "infoOnusCedente " & fTpDado(3, 0, False, 0)
            ' The TSVES columns hold internship data in text, one type 7 value (vlrBolsaTSVES) and
            ' type 8 dates, all outside the key.
            sSQL = sSQL & "natEstagioTSVES " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "nivEstagioTSVES " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "areaAtuacaoTSVES " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "nrApoliceTSVES " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "vlrBolsaTSVES " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "dtPrevistoTerminoTSVES " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "cnpjInstEnsinoTSVES " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeRazaoInstEnsTSVES " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "descLogradouroInstEnsTSVES " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nrLogradouroInstEnsTSVES " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "bairroInstEnsTSVES " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "cepInstEnsTSVES " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "codMunicipioInstEnsTSVES " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ufInstEnsTSVES " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "cnpjAgIntTSVES " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeRazaoAgIntTSVES " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "descLogradouroAgIntTSVES " & fTpDado(10, 80, False, 0)
            sSQL = sSQL & "nrLogradouroAgIntTSVES " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "bairroAgIntTSVES " & fTpDado(10, 60, False, 0)
            sSQL = sSQL & "cepAgIntTSVES " & fTpDado(10, 8, False, 0)
            sSQL = sSQL & "codMunicipioAgIntTSVES " & fTpDado(10, 10, False, 0)
            sSQL = sSQL & "ufAgIntTSVES " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "cpfCoordenadorTSVES " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nomeCoordenadorTSVES " & fTpDado(10, 80, False, 0)
            ' nrReciboRetorno is 50-character text, the same width as nrRecibo above.
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(10, 50, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            ' PK_ESO_CATRA differs from the dependant table's PK_ESO_CATRADEP, so both constraints
            ' can exist in one schema.
            sSQL = sSQL & "Constraint PK_ESO_CATRA "
            ' Five key columns: the four generation columns plus ChvIdentificacao, matching the
            ' five columns declared True above.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha26, the layout check for the dependant table.
            PilhaRetorno.Push(26)
            GoTo MDml
        End If

' Reached after the worker table was created, or directly when it already had CodMotAfast.
MLinha26:
        'Verifica se a estrutura das tabelas estão conformes
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_DEP") Then
            ' Rebuilt when depRPPS is missing; the CREATE below includes it.
            If (Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR_DEP", "depRPPS")) Then
                ' Rebuilding discards the existing dependant rows.
                sSQL = "DROP TABLE ESO_CAD_TRABALHADOR_DEP"
                ' Returns at MLinha27, which recreates the table.
                PilhaRetorno.Push(27)
                GoTo MDml
            End If
        End If

MLinha27:
        'Efetua a criação (ESO_CAD_TRABALHADOR_DEP)
        If (Not fSeJaExisteTabela("ESO_CAD_TRABALHADOR_DEP")) Then
            ' Progress and error text for the dependant table CREATE.
            sMotivo = "Criando ESO_CAD_TRABALHADOR_DEP"
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_TRABALHADOR_DEP ("
            sSQL = sSQL & "DataGeracao " & fTpDado(8, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            ' The worker columns repeat the types and sizes of ESO_CAD_TRABALHADOR, with
            ' chvIdentificacao again declared True.
            sSQL = sSQL & "cpfTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(10, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(10, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(10, 30, False, 0)
            sSQL = sSQL & "NroDependente " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "nomeDep " & fTpDado(10, 80, False, 0)
            ' tpDep is 2-character text, dtNascto uses the date type 8, and cpfDep is 20
            ' characters.
            sSQL = sSQL & "tpDep " & fTpDado(10, 2, False, 0)
            sSQL = sSQL & "dtNascto " & fTpDado(8, 0, False, 0)
            sSQL = sSQL & "cpfDep " & fTpDado(10, 20, False, 0)
            ' depIRRF, depSF and depRPPS are one character each. depRPPS is the column the check
            ' before MLinha27 tests.
            sSQL = sSQL & "depIRRF " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "depSF " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "depRPPS " & fTpDado(10, 1, False, 0)
            sSQL = sSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 0)
            ' PK_ESO_CATRADEP is the dependant table's own constraint name.
            sSQL = sSQL & "Constraint PK_ESO_CATRADEP "
            ' NroDependente in the key lets one worker key hold several dependants.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, NroDependente)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Returns at MLinha28, the first of the three drops that have no recreate step.
            PilhaRetorno.Push(28)
            GoTo MDml
        End If

' These three tables are dropped whenever they exist and are not recreated in this step, so their
' rows are lost.
MLinha28:
        'Efetua a exclusão (ESO_CAD_TRABALHADOR_ASO)
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ASO") Then
            ' No column test here: any existing copy is dropped, whatever its layout.
            sSQL = "DROP TABLE ESO_CAD_TRABALHADOR_ASO"
            ' Returns at MLinha29.
            PilhaRetorno.Push(29)
            GoTo MDml
        End If

MLinha29:
        ' 2806 - Efetua a exclusão (ESO_CAD_TRABALHADOR_ATIV)
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ATIV") Then
            ' Dropped whenever it exists, with no layout test and no CREATE afterwards.
            sSQL = "DROP TABLE ESO_CAD_TRABALHADOR_ATIV"
            ' Returns at MLinha30.
            PilhaRetorno.Push(30)
            GoTo MDml
        End If

MLinha30:
        ' 2806 - Efetua a exclusão (ESO_CAD_TRABALHADOR_ATIV_SEQL)
        If fSeJaExisteTabela("ESO_CAD_TRABALHADOR_ATIV_SEQL") Then
            ' Dropped whenever it exists. This is the last statement the function can execute.
            sSQL = "DROP TABLE ESO_CAD_TRABALHADOR_ATIV_SEQL"
            ' Number 31 sends MDml to MUpdtVersao instead of another step.
            PilhaRetorno.Push(31)
            GoTo MDml
        End If

' Reached by falling through when ESO_CAD_TRABALHADOR_ATIV_SEQL is absent, or through Case 31
' after it is dropped. Here the bar is set to 100 however many statements ran.
MUpdtVersao:
        '***************************************************************
        '*  Atualização versão do sistema                              *
        '***************************************************************
        oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty string tells the caller the step finished.
        fSvcPack669B = ""

MFinaliza:
        ' Reached on success and, through Resume MFinaliza, when the user stops after an error.
        ' The progress display is closed in both cases.
        oProg.CR_Termina()
        ' Stops execution before it runs into Trata_Erro and MDml below, which are entered only
        ' through the error trap or a GoTo.
        Exit Function

' Every failure in this function lands here, including a failed Execute, a failed existence check
' and the empty-stack error raised in MDml. The message carries the error number, the description,
' sMotivo and the statement in sSQL.
Trata_Erro:
        ' Err.Number and Err.Description still hold the failing call's values. sSQL is the last
        ' statement built, so when an existence check fails it may still hold an earlier step's
        ' statement.
        sMensagem = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sMotivo & vbCrLf & sSQL
        ' vbYes is the same value as the MsgBoxResult.Yes that fSvcPack669A compares against.
        If VB6Methods.MsgBox6(sMensagem & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the statement after the one that failed. After a failed
            ' Execute that is the rest of MDml, so the pop still happens. The failed step is not
            ' retried, and the next step runs.
            Resume Next
        End If
        ' Reached when the user answers No. The error text becomes the return value, so the caller
        ' gets a non-empty result.
        fSvcPack669B = sMensagem
        ' Unlike GoTo, Resume ends the active error before jumping to MFinaliza.
        Resume MFinaliza


' Runs sSQL for every step, then returns to the label whose number that step pushed.
MDml:
        ' AtualizaPostgres gets the statement before Execute runs it.
        Call AtualizaPostgres(sSQL)
        ' A failure here goes to Trata_Erro. If the user answers Yes, Resume Next carries on at
        ' the mClasseBD test below, so counting, progress and the pop still happen for the failed
        ' statement.
        mHdlADO.Execute(sSQL)

        ' Only when mClasseBD is 0 is the newly created table passed to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            ' Ajusta os campos que não podem ser nulos
            P = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            ' DROP statements do not contain the CREATE text, so InStr returns 0 for them and only
            ' newly created tables get past this test.
            If P Then
                ' P1 is the first "(" in the whole statement, which the CREATE text places right
                ' after the table name.
                P1 = InStr(sSQL, "(")
                ' The name runs from just after the prefix up to the "(". Example: with P = 1, a
                ' 20-character prefix and "(" at 45, Mid starts at 21 and takes 45 - 1 - 20 = 24
                ' characters. Trim then strips the spaces on either side of the name.
                sTable = Trim(Mid(sSQL, P + Len("CREATE " & mTableComplemento & " TABLE"), P1 - P - Len("CREATE " & mTableComplemento & " TABLE")))
                ' Runs only after a CREATE, with the bare table name just cut out.
                Call sSetPermiteStrNula(sTable)
            End If
        End If


        ' At most 31 statements run in one call, one per step, because every return jumps forward
        ' to a later label. The Short counter therefore cannot overflow.
        nContador += 1
        ' P is overwritten with CR_SetProgresso's result. The value sent is nContador * nNroItens,
        ' so the 31st statement would send 31 * 3.2258, about 100.
        P = oProg.CR_SetProgresso(sMotivo, nContador * nNroItens)

        ' Lets the progress window repaint between statements.
        VB6Methods.DoEvents6()

        ' An empty stack means MDml was reached without a push. Raising error 3 sends that case to
        ' Trata_Erro rather than calling Pop on an empty stack, which would throw.
        If PilhaRetorno.Count = 0 Then
            ' Error 3 is the Visual Basic runtime number for Return without GoSub, so the dialog
            ' names the missing return point in those terms.
            Err.Raise(3)
        End If

        ' Each number returns to the label right after the step that pushed it.
        Select Case PilhaRetorno.Pop()
            ' Case 1 follows the S1000 drop and lands on that table's CREATE check.
            Case 1
                GoTo MLinha1
            Case 2
                GoTo MLinha2
            Case 3
                GoTo MLinha3
            Case 4
                GoTo MLinha4
            ' Case 5 lands on the S1005 layout check after the last S1000 child table.
            Case 5
                GoTo MLinha5
            Case 6
                GoTo MLinha6
            Case 7
                GoTo MLinha7
            Case 8
                GoTo MLinha8
            Case 9
                GoTo MLinha9
            Case 10
                GoTo MLinha10
            Case 11
                GoTo MLinha11
            Case 12
                GoTo MLinha12
            Case 13
                GoTo MLinha13
            Case 14
                GoTo MLinha14
            Case 15
                GoTo MLinha15
            Case 16
                GoTo MLinha16
            Case 17
                GoTo MLinha17
            Case 18
                GoTo MLinha18
            Case 19
                GoTo MLinha19
            Case 20
                GoTo MLinha20
            Case 21
                GoTo MLinha21
            Case 22
                GoTo MLinha22
            Case 23
                GoTo MLinha23
            Case 24
                GoTo MLinha24
            Case 25
                GoTo MLinha25
            Case 26
                GoTo MLinha26
            Case 27
                GoTo MLinha27
            ' Case 28 lands on the first of the three drop-only steps.
            Case 28
                GoTo MLinha28
            Case 29
                GoTo MLinha29
            Case 30
                GoTo MLinha30
            ' Number 31, pushed by the last drop, ends the sequence at the progress update.
            Case 31
                GoTo MUpdtVersao
        End Select

    End Function

End Module
