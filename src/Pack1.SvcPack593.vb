' Brings a database schema up to one service-pack level by running a fixed chain of labelled
' steps, then hands over to fSvcPack593A and fSvcPack593AA. Each step asks CRRotinas whether its
' table or column already exists and, if not, builds a CREATE or ALTER statement from CRRotinas
' fragments and fTpDado column text. It then pushes the number of the next label on Pilha and
' jumps to Continuar, which runs the statement, moves the progress bar and returns through
' Retornar. On class 0 LOCALATG is altered in place; on other classes it is copied aside through
' Update, altered or recreated, and copied back through Proximo.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports CRProg80
Imports CRLibFAD80
Imports VB = Microsoft.VisualBasic

Partial Module Pack1

    Function fSvcPack593() As String
        ' Holds the statement of the current step. Continuar executes it, Proximo and Update
        ' overwrite it with their copy statements, and Erro prints it, so after an error it shows
        ' the last statement assigned. For a failure in Update's DELETE or DROP, or in Proximo's
        ' DROP, that is the copy statement before it.
        Dim sSQL As String = ""
        ' Caption for the progress bar and the error message. The follow-on steps L_44, L_46, L_47
        ' and L_76 to L_82 do not set it, so they report the caption of the step before them, for
        ' example "Alterando LOCALATG" while L_47 runs.
        Dim sProcesso As String = ""
        ' Filled only in Erro. When the user declines to continue it becomes the function's
        ' result, which is how a stop is reported back.
        Dim sMsg As String = ""
        ' Holds the resume points for the jumps to Continuar, Proximo and Update. Each
        ' Push is popped at Retornar before the next Push, so at most one entry is outstanding at
        ' a time.
        Dim Pilha As New Stack(Of Integer)
        ' Character positions used by Continuar to cut the table name out of a CREATE statement.
        ' InStr is 1-based and returns 0 when the text is absent, which is the test Continuar
        ' relies on.
        Dim iPos1 As Short
        Dim iPos2 As Short

        ' Starts at 0 and counts only statements run through Continuar. Steps skipped because
        ' their object exists add nothing, and neither do the copies in Update and Proximo.
        Dim iSeq As Short
        Dim dProgresso As Double
        ' Each counted statement moves the bar by 100/91, about 1.0989 percent. After 10
        ' statements it shows about 10.99, and after 91 statements it reaches 100.
        dProgresso = 100 / 91

        ' Name of the table that Update copies aside and Proximo restores. Only L_45 sets it, to
        ' LOCALATG. Both build the copy's name as T_ followed by this value, so the copy is
        ' T_LOCALATG.
        Dim sTabela As String = ""
        ' Receives the table name cut from a CREATE statement in Continuar on class 0, for
        ' sSetPermiteStrNula.
        Dim sTabAux As String = ""

        ' Nothing after InicializaVariaveis changes sInc, sFP, sAlt or sAP. Every ALTER step in
        ' the chain therefore uses the same four fragments, whatever table it targets.
        Dim sInc As String = ""
        Dim sFP As String = ""

        Dim sAlt As String = ""
        Dim sAP As String = ""

        ' Every runtime error from here on goes to Erro, which lets the user continue or
        ' stop.
        On Error GoTo Erro

        ' Fills the fragments that surround the column lists. Added columns come after sInc and
        ' sAP, changed columns come after sAlt and sAP, and sFP
        ' closes both kinds.
        CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Every step follows one pattern. It asks CRRotinas whether the object exists and builds
        ' the statement only when it does not. It then pushes the number of the next label and
        ' jumps to Continuar. When the object exists the If is skipped, so control falls to the
        ' next label without running anything or moving the bar, and a rerun only repeats what is
        ' still missing.
        If Not CRRotinas.fSeJaExisteTabela("PARAMETRO_ESOCIAL_FILIAL") Then
            sProcesso = "Criando PARAMETRO_ESOCIAL_FILIAL"
            ' mTableComplemento sits between CREATE and TABLE. Continuar searches for exactly this
            ' prefix on class 0, so the two must stay written alike or the table name is not
            ' found.
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE PARAMETRO_ESOCIAL_FILIAL ("
            ' In every CREATE in this function, the third fTpDado argument is True for exactly the
            ' columns named in the Primary Key clause and False for all others. The fourth
            ' argument is 0 for every column.
            sSQL = sSQL & "parFilCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "parFilNroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "parFilNroSequencial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "parFilNomeParametro " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "parFilConteudoParam " & CRRotinas.fTpDado(10, 250, False, 0)
            sSQL = sSQL & "parFilConteudoData " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "parFilConteudoValorInt " & CRRotinas.fTpDado(4, 0, False, 0)
            sSQL = sSQL & "parFilConteudoValorDbl " & CRRotinas.fTpDado(7, 0, False, 0)
            ' The Constraint clause is appended straight after the last column's fTpDado text,
            ' with no separator added here. The parenthesis that closes the column list is added
            ' only in the If below.
            sSQL = sSQL & "Constraint PK_PARESFILIAL "
            sSQL = sSQL & "Primary Key(parFilCodEmpresa, parFilNroFilial, parFilNroSequencial)"

            ' For class 1 the text ends "Primary Key(...) USING INDEX TABLESPACE <gsTSINDEX>)
            ' TABLESPACE <gsTSDADOS>". The index clause thus stays inside the column list and the
            ' data tablespace goes after it. Any other class just gets "Primary Key(...))".
            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Retornar pops this 1 and jumps to L_1, so the next step runs only after Continuar
            ' has executed and counted this CREATE.
            Pilha.Push(1)
            GoTo Continuar
        End If

L_1:
        ' RBSOCIAL has the three-column lookup layout of cadCodDetAssunto, cadDenominacao and
        ' cadReserva. TPLOGRAD, TPESSERV, MOVESOC, TBPAISES, TPDPESOC, CATTRAES, TABOCESO,
        ' SITGRCAT, NATLESAO, MOTAFAES, ESTAGAT and the recreated LOCALATG share it. Only the
        ' sizes of the first two columns differ, here 4 and 100, while cadReserva is always 20.
        If Not CRRotinas.fSeJaExisteTabela("RBSOCIAL") Then
            sProcesso = "Criando RBSOCIAL"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE RBSOCIAL ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 4, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_RBSOCIAL "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(2)
            GoTo Continuar
        End If

L_2:
        ' Key of 2 and name of 50 characters. The FILIAL and GPRS steps below add their own
        ' TipoLogradouro code columns with the same 2-character size.
        If Not CRRotinas.fSeJaExisteTabela("TPLOGRAD") Then
            sProcesso = "Criando TPLOGRAD"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPLOGRAD ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TPLOGRAD "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(3)
            GoTo Continuar
        End If

L_3:
        ' Same layout and sizes as RBSOCIAL. A missing table is created; an existing one is left
        ' as it is, without checking its columns.
        If Not CRRotinas.fSeJaExisteTabela("TPESSERV") Then
            sProcesso = "Criando TPESSERV"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPESSERV ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 4, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TPESSERV "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(4)
            GoTo Continuar
        End If

L_4:
        ' Only rubESNatRub is checked, so all ten columns are added together or not at all. If
        ' rubESNatRub is already present, the other nine are not looked for.
        If Not CRRotinas.fSeJaExisteColuna("RUBRICA", "rubESNatRub") Then
            sProcesso = "Alterando RUBRICA"
            ' Added columns follow sInc and sAP, and sFP ends the list.
            sSQL = "ALTER TABLE RUBRICA" & sInc & sAP
            sSQL = sSQL & "rubESNatRub " & CRRotinas.fTpDado(4, 0, False, 3)
            sSQL = sSQL & "rubESINSS " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESIRRF " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESFGTS " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESContrSind " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESRepDSR " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESRep13S " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESRepFerias " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rubESRepResc " & CRRotinas.fTpDado(3, 0, False, 3)
            ' Every added column but the last takes mode 3 and the last, here rubESFator, takes 4.
            ' The same holds in every adding ALTER in this function. A column appended to any list
            ' must take the 4, and the previous last column goes back to 3.
            sSQL = sSQL & "rubESFator " & CRRotinas.fTpDado(7, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(5)
            GoTo Continuar
        End If

L_5:
        ' Primary key of four columns: rubCodEmpresa, rubCodigoRubrica, rubCodEmpLocal and
        ' rubNroFilLocal. The same rubric can have one row per rubCodEmpLocal and rubNroFilLocal
        ' pair, and a repeated pair is rejected.
        If Not CRRotinas.fSeJaExisteTabela("RUBRICA_ESOCIAL_PROCESSOS") Then
            sProcesso = "Criando RUBRICA_ESOCIAL_PROCESSOS"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE RUBRICA_ESOCIAL_PROCESSOS ("
            sSQL = sSQL & "rubCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "rubCodigoRubrica " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "rubCodEmpLocal " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "rubNroFilLocal " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "rubESTipoProcessoINSS " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "rubESNroProcessoINSS " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "rubESExtDecProcessoINSS " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "rubESTipoProcessoIRRF " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "rubESNroProcessoIRRF " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "rubESTipoProcessoFGTS " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "rubESNroProcessoFGTS " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "rubESTipoProcessoSIND " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "rubESNroProcessoSIND " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_RUBRESPROC "
            sSQL = sSQL & "Primary Key(rubCodEmpresa, rubCodigoRubrica, rubCodEmpLocal, rubNroFilLocal)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(6)
            GoTo Continuar
        End If

L_6:
        ' Checked by its first column, filCodTipoLogradouro. The four columns then go into one
        ' ALTER, with filCAEPFNumero last and in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("FILIAL", "filCodTipoLogradouro") Then
            sProcesso = "Alterando FILIAL"
            sSQL = "ALTER TABLE FILIAL" & sInc & sAP
            sSQL = sSQL & "filCodTipoLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "filTipoLogradouro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "filCNONumero " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "filCAEPFNumero " & CRRotinas.fTpDado(10, 20, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(7)
            GoTo Continuar
        End If

L_7:
        ' The checked name must match the first column of the list exactly. If they drift apart,
        ' every run tries to add all 17 columns again and fails at Erro.
        If Not CRRotinas.fSeJaExisteColuna("GPRS", "grpIndentificador") Then
            sProcesso = "Alterando GPRS"
            sSQL = "ALTER TABLE GPRS" & sInc & sAP
            sSQL = sSQL & "grpIndentificador " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "grpCodTipoLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "grpTipoLogradouro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpAliqRATAjustada " & CRRotinas.fTpDado(7, 0, False, 3)
            sSQL = sSQL & "grpCNAEPreponderante " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "grpCodCAEPF " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpTpInscrContratante " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "grpCNPJContratante " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpCPFContratante " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpTpInscrProprietario " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "grpCNPJProprietario " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpCPFProprietario " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpESCPFTomador " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "grpESTipoRecolhimento " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "grpESTipoEmpresaTomador " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "grpAliqFAPOPP " & CRRotinas.fTpDado(7, 0, False, 3)
            sSQL = sSQL & "grpAliqTerceiros " & CRRotinas.fTpDado(7, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(8)
            GoTo Continuar
        End If

L_8:
        ' A separate check on GPRS, so a database that already has the 17 columns above still gets
        ' grpNroFilial. As the only column in the list, it takes mode 4.
        If Not CRRotinas.fSeJaExisteColuna("GPRS", "grpNroFilial") Then
            sProcesso = "Alterando GPRS"
            sSQL = "ALTER TABLE GPRS" & sInc & sAP
            sSQL = sSQL & "grpNroFilial " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(9)
            GoTo Continuar
        End If

L_9:
        ' The three columns carry no table prefix in their names. The check on ESTipoJornada
        ' decides for all three.
        If Not CRRotinas.fSeJaExisteColuna("RGL_HORARIO", "ESTipoJornada") Then
            sProcesso = "Alterando RGL_HORARIO"
            sSQL = "ALTER TABLE RGL_HORARIO" & sInc & sAP
            sSQL = sSQL & "ESTipoJornada " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "ESTipoEscala " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "ESTipoIntervalo " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(10)
            GoTo Continuar
        End If

L_10:
        ' Keyed by eprCodEmpresa, eprNroFilial and the 50-character eprNrProcesso. A process
        ' number can therefore appear once for each company and branch pair.
        If Not CRRotinas.fSeJaExisteTabela("ESO_PROCESSO_ESOCIAL") Then
            sProcesso = "Criando ESO_PROCESSO_ESOCIAL"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_PROCESSO_ESOCIAL ("
            sSQL = sSQL & "eprCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "eprNroFilial " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "eprNrProcesso " & CRRotinas.fTpDado(10, 50, True, 0)
            sSQL = sSQL & "eprTpProcesso " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "eprDtInicio " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "eprDtEncerramento " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "eprIndDecisao " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "eprDtDecisao " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "eprIndDeposito " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "eprUFVaraProcJud " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "eprCodMunicProcJud " & CRRotinas.fTpDado(10, 10, False, 0)
            sSQL = sSQL & "eprIdVaraProcJud " & CRRotinas.fTpDado(10, 10, False, 0)
            sSQL = sSQL & "eprIndAutoriaProcJud " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "eprObservacao1 " & CRRotinas.fTpDado(10, 250, False, 0)
            sSQL = sSQL & "eprObservacao2 " & CRRotinas.fTpDado(10, 250, False, 0)
            sSQL = sSQL & "eprHabilitado " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOPROCJUD "
            sSQL = sSQL & "Primary Key(eprCodEmpresa, eprNroFilial, eprNrProcesso)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(11)
            GoTo Continuar
        End If

L_11:
        ' Key of egcCodEmpresa, egcCodGPS and egcCompet, giving one row for each company, GPS code
        ' and egcCompet value.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_COMPLEMENTO") Then
            sProcesso = "Criando ESO_GPS_COMPLEMENTO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_COMPLEMENTO ("
            sSQL = sSQL & "egcCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "egcCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "egcCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "egcExpRecBrutaExp12m " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcExpRecBrutaTot12m " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcExpVlrTribRecBruta " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcExpQtdMesesAtiv " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "egcExpPercReducaoLei11774 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcAtcRecBrutaTotMes " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcAtcRecBrutaTotAno " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcAtcRecBrutaAtssMes " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcAtcRecBrutaAtssAno " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcAtcFatorMes " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "egcAtcFator13 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSCOMPL "
            sSQL = sSQL & "Primary Key(egcCodEmpresa, egcCodGPS, egcCompet)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(12)
            GoTo Continuar
        End If

L_12:
        ' The seven-column key of estCodEmpresa, estCodGPS, estCompet, estTpInscricao,
        ' estNrInscricao, estSerie and estNumDocto is repeated in the same order, under est or esp
        ' prefixes, by the next four GPS tables. Because estSerie and estNumDocto are in the key,
        ' they take True like the first five.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_SERV_TOMADOS") Then
            sProcesso = "Criando ESO_GPS_SERV_TOMADOS"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_SERV_TOMADOS ("
            sSQL = sSQL & "estCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "estCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "estTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estNmPrestador " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "estSerie " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estNumDocto " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estDtEmissaoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "estDtPagtoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "estTpServico " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "estIndObra " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "estNrCno " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "estVlrBaseRetencao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrBruto " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrRetencaoApurada " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "estVlrRetencaoSubEmpreitada " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrRetencao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrAdicional " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServico15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServico20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServico25 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estNrProcJud " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "estVlrNaoRetido " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estTpInscrProprietario " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "estNrInscrProprietario " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSSERTOM "
            sSQL = sSQL & "Primary Key(estCodEmpresa, estCodGPS, estCompet, estTpInscricao, estNrInscricao, estSerie, estNumDocto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(13)
            GoTo Continuar
        End If

L_13:
        ' Same key and leading columns as ESO_GPS_SERV_TOMADOS under the esp prefix. It adds
        ' espVlrServicos, espVlrDeducoes and the 20-character espCnpjSubempreiteiro at the end.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_SERV_PRESTADOS") Then
            sProcesso = "Criando ESO_GPS_SERV_PRESTADOS"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_SERV_PRESTADOS ("
            sSQL = sSQL & "espCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "espCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "espTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNmContratante " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "espSerie " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNumDocto " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espDtEmissaoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "espDtPagtoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "espTpServico " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "espIndObra " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "espNrCno " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "espVlrBaseRetencao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrBruto " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrRetencaoApurada " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "espVlrRetencaoSubEmpreitada " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrRetencao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrAdicional " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrServico15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrServico20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrServico25 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espNrProcJud " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "espVlrNaoRetido " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espTpInscrProprietario " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "espNrInscrProprietario " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "espVlrServicos " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrDeducoes " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espCnpjSubempreiteiro " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSSERPRS "
            sSQL = sSQL & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao, espSerie, espNumDocto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(14)
            GoTo Continuar
        End If

L_14:
        ' Repeats the ESO_GPS_SERV_TOMADOS column list with the same key. It then appends
        ' estVlrMatEquip, estVlrServicos, estVlrDeducoes and five estVlrBaseCoop and
        ' estVlrATCBaseCoop columns.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_SERV_TOM_COOP") Then
            sProcesso = "Criando ESO_GPS_SERV_TOM_COOP"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_SERV_TOM_COOP ("
            sSQL = sSQL & "estCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "estCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "estTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estNmPrestador " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "estSerie " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estNumDocto " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estDtEmissaoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "estDtPagtoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "estTpServico " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "estIndObra " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "estNrCno " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "estVlrBaseRetencao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrBruto " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrRetencaoApurada " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "estVlrRetencaoSubEmpreitada " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrRetencao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrAdicional " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServico15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServico20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServico25 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estNrProcJud " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "estVlrNaoRetido " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estTpInscrProprietario " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "estNrInscrProprietario " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "estVlrMatEquip " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrServicos " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrDeducoes " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrBaseCoop " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrATCBaseCoop " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrATCBaseCoop15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrATCBaseCoop20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrATCBaseCoop25 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSSTCOOP "
            sSQL = sSQL & "Primary Key(estCodEmpresa, estCodGPS, estCompet, estTpInscricao, estNrInscricao, estSerie, estNumDocto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(15)
            GoTo Continuar
        End If

L_15:
        ' Unlike ESO_GPS_SERV_PRESTADOS, this list has no retention, process or not-retained
        ' columns. It adds two groups of four espVlrContr columns, for 1NF and 2NF. The
        ' seven-column key is unchanged.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_SERV_PREST_COOP") Then
            sProcesso = "Criando ESO_GPS_SERV_PREST_COOP"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_SERV_PREST_COOP ("
            sSQL = sSQL & "espCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "espCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "espTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNmContratante " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "espSerie " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNumDocto " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espDtEmissaoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "espDtPagtoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "espTpServico " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "espIndObra " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "espNrCno " & CRRotinas.fTpDado(10, 20, False, 0)

            sSQL = sSQL & "espVlrBruto " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrMatEquip " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "espVlrServicos " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrDeducoes " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrBaseCoop " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrServico15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrServico20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrServico25 " & CRRotinas.fTpDado(7, 0, False, 0)

            sSQL = sSQL & "espTpInscrProprietario " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "espNrInscrProprietario " & CRRotinas.fTpDado(10, 20, False, 0)

            sSQL = sSQL & "espVlrContr1NF " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContr1NFServ15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContr1NFServ20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContr1NFServ25 " & CRRotinas.fTpDado(7, 0, False, 0)

            sSQL = sSQL & "espVlrContr2NF " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContr2NFServ15 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContr2NFServ20 " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContr2NFServ25 " & CRRotinas.fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_ESOGPSSPCOOP "
            sSQL = sSQL & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao, espSerie, espNumDocto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(16)
            GoTo Continuar
        End If

L_16:
        ' Shares the seven-column key of the service tables. Its value columns are espVlrBruto and
        ' three espVlr...DescPR columns, with the 50-character espNrProcJud last.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_AQS_PRODUCAO") Then
            sProcesso = "Criando ESO_GPS_AQS_PRODUCAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_AQS_PRODUCAO ("
            sSQL = sSQL & "espCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "espCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "espTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNmContratante " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "espSerie " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNumDocto " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espDtEmissaoNF " & CRRotinas.fTpDado(8, 0, False, 0)
            sSQL = sSQL & "espIndAquisicao " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "espVlrBruto " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrContribDescPR " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "espVlrGilratDescPR " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrSenarDescPR " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espNrProcJud " & CRRotinas.fTpDado(10, 50, False, 0)

            sSQL = sSQL & "Constraint PK_ESOGPSAQSPRD "
            sSQL = sSQL & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao, espSerie, espNumDocto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(17)
            GoTo Continuar
        End If

L_17:
        ' The key stops at espNrInscricao, five columns, because this table has no series or
        ' document columns. A second row for the same company, GPS, competence value and
        ' registration is rejected.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_COM_PRODUCAO") Then
            sProcesso = "Criando ESO_GPS_COM_PRODUCAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_COM_PRODUCAO ("
            sSQL = sSQL & "espCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "espCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "espTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "espNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "espNmContratante " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "espIndComercializacao " & CRRotinas.fTpDado(3, 0, False, 0)
            sSQL = sSQL & "espVlrComercializacao " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrRetidoProdRural " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "espVlrContribDescPR " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "espVlrGilratDescPR " & CRRotinas.fTpDado(7, 0, False, 0)

            sSQL = sSQL & "Constraint PK_ESOGPSCOMPRD "
            sSQL = sSQL & "Primary Key(espCodEmpresa, espCodGPS, espCompet, espTpInscricao, espNrInscricao )"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(18)
            GoTo Continuar
        End If

L_18:
        ' The key adds estTpRepasse and estDtRepasse to the first five columns. That is why both
        ' take True, while the value columns after them take False.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_REC_REC_CLUBE") Then
            sProcesso = "Criando ESO_GPS_REC_REC_CLUBE"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_REC_REC_CLUBE ("
            sSQL = sSQL & "estCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "estCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "estTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estNmRepassador " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "estTpRepasse " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estDtRepasse " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "estVlrRepasse " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrContribPatrocinio " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrContribEspEsportivo " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSRECREC "
            sSQL = sSQL & "Primary Key(estCodEmpresa, estCodGPS, estCompet, estTpInscricao, estNrInscricao, estTpRepasse, estDtRepasse)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(19)
            GoTo Continuar
        End If

L_19:
        ' Column for column the same as ESO_GPS_REC_REC_CLUBE, except that estNmRecebedor replaces
        ' estNmRepassador. It has its own constraint name, PK_ESOGPSRECREP.
        If Not CRRotinas.fSeJaExisteTabela("ESO_GPS_REC_REP_CLUBE") Then
            sProcesso = "Criando ESO_GPS_REC_REP_CLUBE"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_GPS_REC_REP_CLUBE ("
            sSQL = sSQL & "estCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "estCodGPS " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estCompet " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "estTpInscricao " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estNrInscricao " & CRRotinas.fTpDado(10, 20, True, 0)
            sSQL = sSQL & "estNmRecebedor " & CRRotinas.fTpDado(10, 70, False, 0)
            sSQL = sSQL & "estTpRepasse " & CRRotinas.fTpDado(3, 0, True, 0)
            sSQL = sSQL & "estDtRepasse " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "estVlrRepasse " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrContribPatrocinio " & CRRotinas.fTpDado(7, 0, False, 0)
            sSQL = sSQL & "estVlrContribEspEsportivo " & CRRotinas.fTpDado(7, 10, False, 0)
            sSQL = sSQL & "Constraint PK_ESOGPSRECREP "
            sSQL = sSQL & "Primary Key(estCodEmpresa, estCodGPS, estCompet, estTpInscricao, estNrInscricao, estTpRepasse, estDtRepasse)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(20)
            GoTo Continuar
        End If

L_20:
        ' Runs on every pass with no existence check. A changed existing column uses sAlt
        ' and mode 2, while added columns use sInc and modes 3 and 4.
        sProcesso = "Alterando TIPO_PESSOA"
        sSQL = "ALTER TABLE TIPO_PESSOA" & sAlt & sAP
        sSQL = sSQL & "tppDenominacao " & CRRotinas.fTpDado(10, 50, False, 2)
        sSQL = sSQL & sFP

        ' Because no check guards this ALTER, it is executed and counted on every run, even when
        ' tppDenominacao already has size 50.
        Pilha.Push(21)
        GoTo Continuar

L_21:
        ' Runs right after the unguarded change to the same table at L_20. The check on
        ' tppESTipoCategoria decides for all six columns.
        If Not CRRotinas.fSeJaExisteColuna("TIPO_PESSOA", "tppESTipoCategoria") Then
            sProcesso = "Alterando TIPO_PESSOA"
            sSQL = "ALTER TABLE TIPO_PESSOA" & sInc & sAP
            sSQL = sSQL & "tppESTipoCategoria " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tppESTipoVinculo " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tppESParticipaESocial " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tppESTpRegimeTrab " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tppESTpRegimePrev " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tppESNatAtividade " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(22)
            GoTo Continuar
        End If

L_22:
        ' Two columns: pclESTpAcordo in mode 3, then pclESDtAcordo closing the list in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("PARAMCALC", "pclESTpAcordo") Then
            sProcesso = "Alterando PARAMCALC"
            sSQL = "ALTER TABLE PARAMCALC" & sInc & sAP
            sSQL = sSQL & "pclESTpAcordo " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pclESDtAcordo " & CRRotinas.fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(23)
            GoTo Continuar
        End If

L_23:
        ' Departs from the common lookup layout. The third column is the 2-character
        ' cadCausaRescHumanus instead of the 20-character cadReserva.
        If Not CRRotinas.fSeJaExisteTabela("TPRSESOC") Then
            sProcesso = "Criando TPRSESOC"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPRSESOC ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadCausaRescHumanus " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "Constraint PK_TPRSESOC "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(24)
            GoTo Continuar
        End If

L_24:
        ' Common lookup layout with a 2-character key. The TIPO_MOVIMENTACAO and HIST_MOVIMENTACAO
        ' steps that follow add 2-character code columns.
        If Not CRRotinas.fSeJaExisteTabela("MOVESOC") Then
            sProcesso = "Criando MOVESOC"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE MOVESOC ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_MOVESOC "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(25)
            GoTo Continuar
        End If

L_25:
        ' A single added column, so it alone takes mode 4.
        If Not CRRotinas.fSeJaExisteColuna("TIPO_MOVIMENTACAO", "tpmCodESocial") Then
            sProcesso = "Alterando TIPO_MOVIMENTACAO"
            sSQL = "ALTER TABLE TIPO_MOVIMENTACAO" & sInc & sAP
            sSQL = sSQL & "tpmCodESocial " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(26)
            GoTo Continuar
        End If

L_26:
        ' A single added column, checked by the same name it adds.
        If Not CRRotinas.fSeJaExisteColuna("HIST_MOVIMENTACAO", "hmvCodMovimESocial") Then
            sProcesso = "Alterando HIST_MOVIMENTACAO"
            sSQL = "ALTER TABLE HIST_MOVIMENTACAO" & sInc & sAP
            sSQL = sSQL & "hmvCodMovimESocial " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(27)
            GoTo Continuar
        End If

L_27:
        ' Thirteen columns are checked through the first, rscESCausaRscESocial. The three Obs
        ' columns are 255 characters, the widest text size in this list.
        If Not CRRotinas.fSeJaExisteColuna("SELECAO_RESCISAO", "rscESCausaRscESocial") Then
            sProcesso = "Alterando SELECAO_RESCISAO"
            sSQL = "ALTER TABLE SELECAO_RESCISAO" & sInc & sAP
            sSQL = sSQL & "rscESCausaRscESocial " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "rscESTpAvisoPrevio " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rscESTpAvisoPrevioObs " & CRRotinas.fTpDado(10, 255, False, 3)
            sSQL = sSQL & "rscESNrReciboDeslig " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "rscESDtReciboAviso " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "rscESNrProcTrabalhista " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "rscESNrAtestadoObito " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "rscESDiretorNaoEmpregado " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rscESMotivoCancelamento " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "rscESDtCancelamento " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "rscESMotivoCancelamentoObs " & CRRotinas.fTpDado(10, 255, False, 3)
            sSQL = sSQL & "rscESNrInscricaoSucessao " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "rscESSucessaoObs " & CRRotinas.fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(28)
            GoTo Continuar
        End If

L_28:
        ' A single column, checked and added by the same name.
        If Not CRRotinas.fSeJaExisteColuna("TIPOFOLHA", "tflESTpFolhaESocial") Then
            sProcesso = "Alterando TIPOFOLHA"
            sSQL = "ALTER TABLE TIPOFOLHA" & sInc & sAP
            sSQL = sSQL & "tflESTpFolhaESocial " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(29)
            GoTo Continuar
        End If

L_29:
        ' The statement text keeps a space before sInc, which differs from the other ALTER
        ' steps.
        If Not CRRotinas.fSeJaExisteColuna("ESTCIVIL", "cadCodRAIS") Then
            sProcesso = "Alterando ESTCIVIL"
            sSQL = "ALTER TABLE ESTCIVIL " & sInc & sAP
            ' cadCodRAIS is 2 characters here. The same column name is 10 in
            ' CARACTERISTICA_DETALHE, 5 in NACIONAL, 3 in CATEGTRA, 2 in TABOCOR and PARECMED and
            ' 1 in RISCOCUP, so each table's step carries its own size.
            sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(30)
            GoTo Continuar
        End If

L_30:
        sProcesso = "Alterando CARACTERISTICA_DETALHE"
        ' Unchecked, like L_20. The change of cadCodRAIS to 10 characters is sent through sAlt and
        ' mode 2 on every run and counts as a step each time.
        sSQL = "ALTER TABLE CARACTERISTICA_DETALHE" & sAlt & sAP
        sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 10, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(31)
        GoTo Continuar

L_31:
        If Not CRRotinas.fSeJaExisteColuna("NACIONAL", "cadCodRAIS") Then
            sProcesso = "Alterando NACIONAL"
            ' The table text again has a space before sInc, as in the ESTCIVIL step. The check
            ' uses the same column name as ESTCIVIL, but on NACIONAL.
            sSQL = "ALTER TABLE NACIONAL " & sInc & sAP
            sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 5, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(32)
            GoTo Continuar
        End If

L_32:
        ' Common lookup layout with a 5-character key, the same size as the cadCodRAIS added to
        ' NACIONAL just before.
        If Not CRRotinas.fSeJaExisteTabela("TBPAISES") Then
            sProcesso = "Criando TBPAISES"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TBPAISES ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 5, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TBPAISES "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(33)
            GoTo Continuar
        End If

L_33:
        ' Common lookup layout with a 2-character key. The next two steps add 2-character
        ' tpDepESocial columns to TIPO_DEPEND and DEPENDENTE.
        If Not CRRotinas.fSeJaExisteTabela("TPDPESOC") Then
            sProcesso = "Criando TPDPESOC"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TPDPESOC ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TPDPESOC "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(34)
            GoTo Continuar
        End If

L_34:
        ' A single column in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("TIPO_DEPEND", "tdpESTpDepESocial") Then
            sProcesso = "Alterando TIPO_DEPEND"
            sSQL = "ALTER TABLE TIPO_DEPEND" & sInc & sAP
            sSQL = sSQL & "tdpESTpDepESocial " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(35)
            GoTo Continuar
        End If

L_35:
        ' Three columns checked through depESTpDepESocial, with depESRICDtExpedicao closing the
        ' list in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("DEPENDENTE", "depESTpDepESocial") Then
            sProcesso = "Alterando DEPENDENTE"
            sSQL = "ALTER TABLE DEPENDENTE" & sInc & sAP
            sSQL = sSQL & "depESTpDepESocial " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "depESRICOrgaoEmissor " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "depESRICDtExpedicao " & CRRotinas.fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(36)
            GoTo Continuar
        End If

L_36:
        ' A single 3-character cadCodRAIS column.
        If Not CRRotinas.fSeJaExisteColuna("CATEGTRA", "cadCodRAIS") Then
            sProcesso = "Alterando CATEGTRA"
            sSQL = "ALTER TABLE CATEGTRA" & sInc & sAP
            sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 3, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(37)
            GoTo Continuar
        End If

L_37:
        ' Common lookup layout with a 3-character key.
        If Not CRRotinas.fSeJaExisteTabela("CATTRAES") Then
            sProcesso = "Criando CATTRAES"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE CATTRAES ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 3, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_CATTRAES "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(38)
            GoTo Continuar
        End If

L_38:
        ' A single 2-character cadCodRAIS column.
        If Not CRRotinas.fSeJaExisteColuna("TABOCOR", "cadCodRAIS") Then
            sProcesso = "Alterando TABOCOR"
            sSQL = "ALTER TABLE TABOCOR" & sInc & sAP
            sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(39)
            GoTo Continuar
        End If

L_39:
        ' Common lookup layout with a 2-character key.
        If Not CRRotinas.fSeJaExisteTabela("TABOCESO") Then
            sProcesso = "Criando TABOCESO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TABOCESO ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TABOCESO "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(40)
            GoTo Continuar
        End If

L_40:
        ' A single column, checked by its own name.
        If Not CRRotinas.fSeJaExisteColuna("TIPOSAL", "cadTipoSalESocial") Then
            sProcesso = "Alterando TIPOSAL"
            sSQL = "ALTER TABLE TIPOSAL" & sInc & sAP
            sSQL = sSQL & "cadTipoSalESocial " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(41)
            GoTo Continuar
        End If

L_41:
        ' A single column, checked by its own name.
        If Not CRRotinas.fSeJaExisteColuna("TIPCONTR", "cadCodTipoContrESocial") Then
            sProcesso = "Alterando TIPCONTR"
            sSQL = "ALTER TABLE TIPCONTR" & sInc & sAP
            sSQL = sSQL & "cadCodTipoContrESocial " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(42)
            GoTo Continuar
        End If

L_42:
        ' Common lookup layout with a 10-character key, the widest key among these lookup tables.
        If Not CRRotinas.fSeJaExisteTabela("SITGRCAT") Then
            sProcesso = "Criando SITGRCAT"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SITGRCAT ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_SITGRCAT "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(43)
            GoTo Continuar
        End If

L_43:
        ' From here to L_49 LOCALATG gets cadCodDetAssunto set to 10 and cadDenominacao to 100
        ' characters, with no existence check. One of three paths is taken, chosen by mClasseBD.
        sProcesso = "Alterando LOCALATG"

        ' On class 0 both columns are altered in place. Push 44 resumes at L_44 for the second
        ' column, which pushes 45. Retornar sends 45 to L_50, so the copy steps from L_45 to L_49
        ' never run on class 0.
        If CRRotinas.mClasseBD = 0 Then
            sSQL = "ALTER TABLE LOCALATG" & sAlt & sAP
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, False, 2)
            sSQL = sSQL & sFP

            Pilha.Push(44)
            GoTo Continuar
        Else
            ' Every class except 0 saves the rows first, in Update, and comes back at
            ' L_46.
            GoTo L_45
        End If

L_44:
        ' Reached only on class 0. sProcesso still reads "Alterando LOCALATG" from L_43.
        sSQL = "ALTER TABLE LOCALATG" & sAlt & sAP
        sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 2)
        sSQL = sSQL & sFP

        ' Retornar maps 45 to L_50, not to L_45, and that mapping is what ends the class 0 path
        ' here.
        Pilha.Push(45)
        GoTo Continuar

' Update and Proximo both build their statements from sTabela. Nothing between here and
' L_49 changes it, so the copy-back still targets LOCALATG.
L_45:
        sTabela = "LOCALATG"

        ' Update runs next, not Continuar. It does not call AtualizaPostgres, count a step or move
        ' the bar. It falls through to Retornar, which pops 46 and continues at L_46.
        Pilha.Push(46)
        GoTo Update

L_46:
        ' Class 1 kept LOCALATG in Update and only deleted its rows, so its columns can be
        ' altered here. The rows are restored afterwards at L_49.
        If CRRotinas.mClasseBD = 1 Then
            sSQL = "ALTER TABLE LOCALATG" & sAlt & sAP
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, False, 2)
            sSQL = sSQL & sFP

            ' Push 47 leads to L_47 for the second column. L_47 then pushes 48, which Retornar
            ' maps to L_49, so class 1 never reaches the recreate at L_48.
            Pilha.Push(47)
            GoTo Continuar
        Else
            ' The remaining classes dropped LOCALATG in Update, so the table has to be
            ' recreated before the rows can return.
            GoTo L_48
        End If

L_47:
        ' Reached only on class 1, while LOCALATG is empty after the DELETE in Update.
        sSQL = "ALTER TABLE LOCALATG" & sAlt & sAP
        sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(48)
        GoTo Continuar

L_48:
        ' Recreates LOCALATG directly at the target sizes: key 10, cadDenominacao 100 and
        ' cadReserva 20. These classes therefore need no ALTER. The table must exist again before
        ' Proximo can insert the saved rows.
        sProcesso = "Recriando LOCALATG"
        sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE LOCALATG ("
        sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
        sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
        sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
        sSQL = sSQL & " CONSTRAINT PK_LOCALATG"
        sSQL = sSQL & " PRIMARY KEY (cadCodDetAssunto)"

        If CRRotinas.mClasseBD = 1 Then
            sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
            sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
        Else
            sSQL = sSQL & ")"
        End If

        ' Continuar runs the CREATE and counts it. Popping 49 then brings control to L_49 for the
        ' copy back.
        Pilha.Push(49)
        GoTo Continuar

L_49:
        ' Proximo inserts every row of T_LOCALATG back into LOCALATG with SELECT *, which works
        ' only while both tables list the same columns in the same order. It then drops the copy
        ' and returns through 50 to L_50.
        Pilha.Push(50)
        GoTo Proximo

L_50:
        ' All LOCALATG paths meet here. AGCAUAC and then AGCAUDC get cadDenominacao resized to 100
        ' with no existence check, on every run.
        sProcesso = "Alterando AGCAUAC"
        sSQL = "ALTER TABLE AGCAUAC" & sAlt & sAP
        sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(51)
        GoTo Continuar

L_51:
        sProcesso = "Alterando AGCAUDC"
        sSQL = "ALTER TABLE AGCAUDC" & sAlt & sAP
        sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(52)
        GoTo Continuar

L_52:
        ' A single 2-character cadCodRAIS column.
        If Not CRRotinas.fSeJaExisteColuna("PARECMED", "cadCodRAIS") Then
            sProcesso = "Alterando PARECMED"
            sSQL = "ALTER TABLE PARECMED" & sInc & sAP
            sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(53)
            GoTo Continuar
        End If

L_53:
        ' Common lookup layout plus a 1-character cadCodRAIS, declared at creation rather than
        ' added later as for the other tables.
        If Not CRRotinas.fSeJaExisteTabela("RISCOCUP") Then
            sProcesso = "Criando RISCOCUP"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE RISCOCUP ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "cadCodRAIS " & CRRotinas.fTpDado(10, 1, False, 0)
            sSQL = sSQL & "Constraint PK_RISCOCUP "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(54)
            GoTo Continuar
        End If

L_54:
        ' A single 10-character column, checked by its own name.
        If Not CRRotinas.fSeJaExisteColuna("SAU_CAD_RISCO", "srsCodAgente") Then
            sProcesso = "Alterando SAU_CAD_RISCO"
            sSQL = "ALTER TABLE SAU_CAD_RISCO" & sInc & sAP
            sSQL = sSQL & "srsCodAgente " & CRRotinas.fTpDado(10, 10, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(55)
            GoTo Continuar
        End If

L_55:
        ' Two columns, exmExameNaoIntASO in mode 3 and exmExameNaoIntPPP in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("EXAME_MEDICO", "exmExameNaoIntASO") Then
            sProcesso = "Alterando EXAME_MEDICO"
            sSQL = "ALTER TABLE EXAME_MEDICO" & sInc & sAP
            sSQL = sSQL & "exmExameNaoIntASO " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "exmExameNaoIntPPP " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(56)
            GoTo Continuar
        End If

L_56:
        ' A single column in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("SAU_ASO", "asoESDtAso") Then
            sProcesso = "Alterando SAU_ASO"
            sSQL = "ALTER TABLE SAU_ASO" & sInc & sAP
            sSQL = sSQL & "asoESDtAso " & CRRotinas.fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(57)
            GoTo Continuar
        End If

L_57:
        ' The check is on cslMotivo1, the second column, rather than on cslESCodCNES, the first.
        ' When it is missing, all seventeen columns are still added in one statement.
        If Not CRRotinas.fSeJaExisteColuna("SAU_CONSULTA", "cslMotivo1") Then
            sProcesso = "Alterando SAU_CONSULTA"
            sSQL = "ALTER TABLE SAU_CONSULTA" & sInc & sAP
            sSQL = sSQL & "cslESCodCNES " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "cslMotivo1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslMotivo2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslMotivo3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDiagnostico1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDiagnostico2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDiagnostico3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslProcClinicos1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslProcClinicos2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslProcClinicos3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDescrNatLesao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDescrNatLesao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDescrNatLesao3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslDescrNatLesao4 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslObservacao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslObservacao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cslObservacao3 " & CRRotinas.fTpDado(10, 250, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(58)
            GoTo Continuar
        End If

L_58:
        ' A single 2-character column.
        If Not CRRotinas.fSeJaExisteColuna("SAU_MEDICO", "smdUfCRM") Then
            sProcesso = "Alterando SAU_MEDICO"
            sSQL = "ALTER TABLE SAU_MEDICO" & sInc & sAP
            sSQL = sSQL & "smdUfCRM " & CRRotinas.fTpDado(10, 2, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(59)
            GoTo Continuar
        End If

L_59:
        ' Common lookup layout with a 10-character key, the same size as cnlNatLesao and
        ' hacCodNatLesao in the tables created after it.
        If Not CRRotinas.fSeJaExisteTabela("NATLESAO") Then
            sProcesso = "Criando NATLESAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE NATLESAO ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_NATLESAO "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(60)
            GoTo Continuar
        End If

L_60:
        ' Every column is in the key (cnlCodPessoa, cnlDataConsulta, the 4-character
        ' cnlHoraConsulta and cnlNatLesao). The table therefore holds only key rows, and repeating
        ' a row is rejected.
        If Not CRRotinas.fSeJaExisteTabela("SAU_CONSULTA_NAT_LESAO") Then
            sProcesso = "Criando SAU_CONSULTA_NAT_LESAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE SAU_CONSULTA_NAT_LESAO ("
            sSQL = sSQL & "cnlCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "cnlDataConsulta " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "cnlHoraConsulta " & CRRotinas.fTpDado(10, 4, True, 0)
            sSQL = sSQL & "cnlNatLesao " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "Constraint PK_SAUCSNATLES "
            sSQL = sSQL & "Primary Key(cnlCodPessoa, cnlDataConsulta, cnlHoraConsulta, cnlNatLesao)"
            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(61)
            GoTo Continuar
        End If

L_61:
        ' Common lookup layout with a 2-character key.
        If Not CRRotinas.fSeJaExisteTabela("MOTAFAES") Then
            sProcesso = "Criando MOTAFAES"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE MOTAFAES ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 100, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_MOTAFAES "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(62)
            GoTo Continuar
        End If

L_62:
        ' Unchecked resize of tafDenominacao to 50 on every run. It runs just before L_63 adds
        ' columns to the same table.
        sProcesso = "Alterando TIPO_AFASTAMENTO"
        sSQL = "ALTER TABLE TIPO_AFASTAMENTO" & sAlt & sAP
        sSQL = sSQL & "tafDenominacao " & CRRotinas.fTpDado(10, 50, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(63)
        GoTo Continuar

L_63:
        ' The check names tafIndEstabilidade, the last column of the list, rather than the first.
        ' The five columns are still added together.
        If Not CRRotinas.fSeJaExisteColuna("TIPO_AFASTAMENTO", "tafIndEstabilidade") Then
            sProcesso = "Alterando TIPO_AFASTAMENTO"
            sSQL = "ALTER TABLE TIPO_AFASTAMENTO" & sInc & sAP
            sSQL = sSQL & "tafESIntegraESocial " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tafESCodESocial " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "tafESCodRetESocial " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "tafESContemplaCAT " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "tafIndEstabilidade " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(64)
            GoTo Continuar
        End If

L_64:
        ' A single column, checked by its own name.
        If Not CRRotinas.fSeJaExisteColuna("RGL_TIPOOCORR_DISCIPLINAR", "todESIntegraESocial") Then
            sProcesso = "Alterando RGL_TIPOOCORR_DISCIPLINAR"
            sSQL = "ALTER TABLE RGL_TIPOOCORR_DISCIPLINAR" & sInc & sAP
            sSQL = sSQL & "todESIntegraESocial " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(65)
            GoTo Continuar
        End If

L_65:
        ' A single column, checked by its own name, the same layout as the step before on the
        ' other disciplinary table.
        If Not CRRotinas.fSeJaExisteColuna("RGL_HISTORICO_DISCIPLINAR", "hdcESIntegraESocial") Then
            sProcesso = "Alterando RGL_HISTORICO_DISCIPLINAR"
            sSQL = "ALTER TABLE RGL_HISTORICO_DISCIPLINAR" & sInc & sAP
            sSQL = sSQL & "hdcESIntegraESocial " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(66)
            GoTo Continuar
        End If

L_66:
        ' Five columns checked through pfuESIndMV. FICHAFINANC_HEADER and HIST_COD_GFIP later add
        ' columns with the same sizes for IndMV, IndSimples, CodCateg and GrauExp.
        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuESIndMV") Then
            sProcesso = "Alterando PESSOA_FUNC"
            sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
            sSQL = sSQL & "pfuESIndMV " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfuESIndSimples " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfuESCodCateg " & CRRotinas.fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pfuESGrauExp " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfuESTpContaBancaria " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(67)
            GoTo Continuar
        End If

L_67:
        ' All 39 columns go into one ALTER. The blank lines only group the source text and add
        ' nothing to the statement. pffESESCodInstEnsino and pffESESCodAgenteIntegracao are 10
        ' characters, the same size as the keys of ESO_INST_ENSINO and ESO_AGENTE_INTEGRACAO
        ' created at L_69 and L_70.
        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESTpAdmissao") Then
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESTpAdmissao " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESIndAdmissao " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESIndPrimeiroEmprego " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESTpRegimeTrab " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESTpRegimePrev " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESNatAtividade " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESVlrSalVariavel " & CRRotinas.fTpDado(7, 0, False, 3)
            sSQL = sSQL & "pffESUnidSalVariavel " & CRRotinas.fTpDado(10, 1, False, 3)
            sSQL = sSQL & "pffESProcJud " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "pffESOptanteFGTS " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESCNPJEmpregadorAnterior " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pffESMatriculaAnterior " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pffESInicioVinculo " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pffESObsVincAnterior " & CRRotinas.fTpDado(10, 255, False, 3)

            sSQL = sSQL & "pffESCNPJCedente " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pffESMatriculaCedente " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pffESAdmissaoCedente " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pffESInfoOnusCedente " & CRRotinas.fTpDado(3, 0, False, 3)

            sSQL = sSQL & "pffESMSCategOrigem " & CRRotinas.fTpDado(10, 3, False, 3)
            sSQL = sSQL & "pffESMSCNPJOrigem " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pffESMSDtAdmissaoOrigem " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pffESMSMatricOrigem " & CRRotinas.fTpDado(10, 20, False, 3)

            sSQL = sSQL & "pffESESNatEstagio " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESESNivEstagio " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESESAreaAtuacao " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "pffESESNrApolice " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "pffESESVlrBolsa " & CRRotinas.fTpDado(7, 0, False, 3)
            sSQL = sSQL & "pffESESDtPrevistaTermino " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pffESESCodInstEnsino " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "pffESESCodAgenteIntegracao " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "pffESESCoordEstagioCPF " & CRRotinas.fTpDado(10, 15, False, 3)
            sSQL = sSQL & "pffESESCoordEstagioNome " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "pffESESCoordEstagioCodPessoa " & CRRotinas.fTpDado(4, 0, False, 3)
            sSQL = sSQL & "pffESDtinicio " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pffESReintTipo " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pffESReintNrProcesso " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "pffESReintNrLeiAnistia " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "pffESReintDtEfeito " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pffESReintDtEfeitoRetorno " & CRRotinas.fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(68)
            GoTo Continuar
        End If

L_68:
        ' Twenty-one columns checked through fihESIndMV. The first four repeat the PESSOA_FUNC
        ' sizes, and the ...Orig groups follow. fihESNrInscricaoOrig closes the list in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("FICHAFINANC_HEADER", "fihESIndMV") Then
            sProcesso = "Alterando FICHAFINANC_HEADER"
            sSQL = "ALTER TABLE FICHAFINANC_HEADER" & sInc & sAP
            sSQL = sSQL & "fihESIndMV " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESIndSimples " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESCodCateg " & CRRotinas.fTpDado(10, 3, False, 3)
            sSQL = sSQL & "fihESGrauExp " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESTpInscricao " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESNrInscricao " & CRRotinas.fTpDado(10, 20, False, 3)

            sSQL = sSQL & "fihDataCompetOrig " & CRRotinas.fTpDado(4, 0, False, 3)
            sSQL = sSQL & "fihDtInicVigenciaOrig " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "fihDtFimVigenciaOrig " & CRRotinas.fTpDado(8, 0, False, 3)

            sSQL = sSQL & "fihCodEmpresaOrig " & CRRotinas.fTpDado(10, 3, False, 3)
            sSQL = sSQL & "fihNroFilialOrig " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihCodLotacaoOrig " & CRRotinas.fTpDado(10, 17, False, 3)
            sSQL = sSQL & "fihCodGPSOrig " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESCodCategOrig " & CRRotinas.fTpDado(10, 3, False, 3)
            sSQL = sSQL & "fihCodCargoOrig " & CRRotinas.fTpDado(10, 8, False, 3)
            sSQL = sSQL & "fihNroMatrExternoOrig " & CRRotinas.fTpDado(4, 0, False, 3)

            sSQL = sSQL & "fihESIndMVOrig " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESIndSimplesOrig " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESGrauExpOrig " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESTpInscricaoOrig " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "fihESNrInscricaoOrig " & CRRotinas.fTpDado(10, 20, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(69)
            GoTo Continuar
        End If

L_69:
        ' Twelve columns keyed by the 10-character eieCodInstEnsino. ESO_AGENTE_INTEGRACAO in the
        ' next step has the same twelve sizes in the same order.
        If Not CRRotinas.fSeJaExisteTabela("ESO_INST_ENSINO") Then
            sProcesso = "Criando ESO_INST_ENSINO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_INST_ENSINO ("
            sSQL = sSQL & "eieCodInstEnsino " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "eieNomeInstEnsino " & CRRotinas.fTpDado(10, 80, False, 0)
            sSQL = sSQL & "eieCNPJInstEnsino " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "eieTpLogradouroInst " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "eieDescLogradouroInst " & CRRotinas.fTpDado(10, 80, False, 0)
            sSQL = sSQL & "eieNrLogradouroInst " & CRRotinas.fTpDado(10, 10, False, 0)
            sSQL = sSQL & "eieComplemLogrInst " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "eieBairroInst " & CRRotinas.fTpDado(10, 30, False, 0)
            sSQL = sSQL & "eieCidadeInst " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "eieUFInst " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "eieCEPInst " & CRRotinas.fTpDado(10, 8, False, 0)
            sSQL = sSQL & "eieCodMunicipioInst " & CRRotinas.fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Constraint PK_ESOINSTENS "
            sSQL = sSQL & "Primary Key(eieCodInstEnsino)"
            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(70)
            GoTo Continuar
        End If

L_70:
        ' Same layout and sizes as ESO_INST_ENSINO, keyed by eaiCodAgenteIntegr.
        If Not CRRotinas.fSeJaExisteTabela("ESO_AGENTE_INTEGRACAO") Then
            sProcesso = "Criando ESO_AGENTE_INTEGRACAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESO_AGENTE_INTEGRACAO ("
            sSQL = sSQL & "eaiCodAgenteIntegr " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "eaiNomeAgenteIntegr " & CRRotinas.fTpDado(10, 80, False, 0)
            sSQL = sSQL & "eaiCNPJAgenteIntegr " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "eaiTpLogradouroAgent " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "eaiDescLogradouroAgent " & CRRotinas.fTpDado(10, 80, False, 0)
            sSQL = sSQL & "eaiNrLogradouroAgent " & CRRotinas.fTpDado(10, 10, False, 0)
            sSQL = sSQL & "eaiComplemLogrAgent " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "eaiBairroAgent " & CRRotinas.fTpDado(10, 30, False, 0)
            sSQL = sSQL & "eaiCidadeAgent " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "eaiUFAgent " & CRRotinas.fTpDado(10, 2, False, 0)
            sSQL = sSQL & "eaiCEPAgent " & CRRotinas.fTpDado(10, 8, False, 0)
            sSQL = sSQL & "eaiCodMunicipioAgent " & CRRotinas.fTpDado(10, 10, False, 0)
            sSQL = sSQL & "Constraint PK_ESOAGENTINT "
            sSQL = sSQL & "Primary Key(eaiCodAgenteIntegr)"
            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(71)
            GoTo Continuar
        End If

L_71:
        ' Nineteen columns checked through pfiESNascCodMunicipio, with pfiESDeficObservacao
        ' closing the list in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("PESSOA_FISICA", "pfiESNascCodMunicipio") Then
            sProcesso = "Alterando PESSOA_FISICA"
            sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            sSQL = sSQL & "pfiESNascCodMunicipio " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pfiESNascCodPaisNascto " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "pfiESRICOrgaoEmissor " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "pfiESRICDtExpedicao " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiESRNEOrgaoEmissor " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "pfiESRNEDtExpedicao " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiESOCDtExpedicao " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiESOCDtValidade " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiESCNHOrgaoEmissor " & CRRotinas.fTpDado(10, 30, False, 3)
            sSQL = sSQL & "pfiESCNHDtExpedicao " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiESResidenciaPropria " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESRecursoFGTS " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESEstrDtNaturalizacao " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "pfiESEstrFilhosBr " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESDeficDeMotora " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESDeficDeVisual " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESDeficDeAuditiva " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESDeficReabilitado " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "pfiESDeficObservacao " & CRRotinas.fTpDado(10, 255, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(72)
            GoTo Continuar
        End If

L_72:
        ' Unchecked resize of pfiProfisSiglaConselho to 20 on every run, after the guarded
        ' additions to the same table at L_71.
        sProcesso = "Alterando PESSOA_FISICA"
        sSQL = "ALTER TABLE PESSOA_FISICA" & sAlt & sAP
        sSQL = sSQL & "pfiProfisSiglaConselho " & CRRotinas.fTpDado(10, 20, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(73)
        GoTo Continuar

L_73:
        ' Ten columns checked through pesESEndTpLogradouro, with pesESExtCodPostal last in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("PESSOA_PESS", "pesESEndTpLogradouro") Then
            sProcesso = "Alterando PESSOA_PESS"
            sSQL = "ALTER TABLE PESSOA_PESS" & sInc & sAP
            sSQL = sSQL & "pesESEndTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "pesESEndCodMunicipio " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pesESExtPaisResidencia " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "pesESExtTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "pesESExtDescLogradouro " & CRRotinas.fTpDado(10, 100, False, 3)
            sSQL = sSQL & "pesESExtNrLogradouro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "pesESExtComplemento " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "pesESExtBairro " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "pesESExtNomeCidade " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "pesESExtCodPostal " & CRRotinas.fTpDado(10, 20, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(74)
            GoTo Continuar
        End If

L_74:
        ' The largest list here, 75 columns in one ALTER, checked only through hacESIndCatParcial.
        ' The Testem3, Testem4 and Testem5 groups each carry the same eleven columns with the same
        ' sizes.
        If Not CRRotinas.fSeJaExisteColuna("HIST_ACIDTRAB_DOENCA_OCUP", "hacESIndCatParcial") Then
            sProcesso = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
            sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sInc & sAP

            sSQL = sSQL & "hacESIndCatParcial " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hacESCodSitGeradora " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "hacESTpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESDescLogradouro " & CRRotinas.fTpDado(10, 100, False, 3)
            sSQL = sSQL & "hacESNrLogradouro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESComplemento " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESBairro " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESCEP " & CRRotinas.fTpDado(10, 8, False, 3)
            sSQL = sSQL & "hacCodMunicipio " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "hacESTestem1TpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem1CodMunicipio " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "hacESTestem2TpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem2CodMunicipio " & CRRotinas.fTpDado(10, 10, False, 3)
            sSQL = sSQL & "hacESDtCatOrigem " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "hacESNrCatOrigem " & CRRotinas.fTpDado(10, 20, False, 3)

            sSQL = sSQL & "hacESTestem3Nome " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem3TpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem3Rua " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem3Nro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESTestem3Compl " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESTestem3Bairro " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESTestem3CEP " & CRRotinas.fTpDado(10, 8, False, 3)
            sSQL = sSQL & "hacESTestem3Municipio " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem3UF " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem3Telef " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESTestem3CodMunicipio " & CRRotinas.fTpDado(10, 10, False, 3)

            sSQL = sSQL & "hacESTestem4Nome " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem4TpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem4Rua " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem4Nro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESTestem4Compl " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESTestem4Bairro " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESTestem4CEP " & CRRotinas.fTpDado(10, 8, False, 3)
            sSQL = sSQL & "hacESTestem4Municipio " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem4UF " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem4Telef " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESTestem4CodMunicipio " & CRRotinas.fTpDado(10, 10, False, 3)

            sSQL = sSQL & "hacESTestem5Nome " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem5TpLogradouro " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem5Rua " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem5Nro " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESTestem5Compl " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESTestem5Bairro " & CRRotinas.fTpDado(10, 50, False, 3)
            sSQL = sSQL & "hacESTestem5CEP " & CRRotinas.fTpDado(10, 8, False, 3)
            sSQL = sSQL & "hacESTestem5Municipio " & CRRotinas.fTpDado(10, 80, False, 3)
            sSQL = sSQL & "hacESTestem5UF " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hacESTestem5Telef " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESTestem5CodMunicipio " & CRRotinas.fTpDado(10, 10, False, 3)

            sSQL = sSQL & "hacESCodCNES " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hacESDtAtendimento " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "hacESHrAtendimento " & CRRotinas.fTpDado(10, 4, False, 3)
            sSQL = sSQL & "hacESIndInternacao " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hacESDurTratamento " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hacESIndAfastamento " & CRRotinas.fTpDado(3, 0, False, 3)

            sSQL = sSQL & "hacESDescLesao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDescLesao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDescLesao3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDescLesao4 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDiagProvavel1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDiagProvavel2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDiagProvavel3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESDiagProvavel4 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESObservacao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESObservacao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESObservacao3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacESObservacao4 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacLocalAtingido1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacLocalAtingido2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacLocalAtingido3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacAgCauAcid1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacAgCauAcid2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacAgCauAcid3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacAgCauDoe1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacAgCauDoe2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hacAgCauDoe3 " & CRRotinas.fTpDado(10, 250, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(75)
            GoTo Continuar
        End If

L_75:
        ' L_75 to L_82 resize eight existing columns with one ALTER each and no checks. Every run
        ' therefore sends all eight and counts each one as a step.
        sProcesso = "Alterando HIST_ACIDTRAB_DOENCA_OCUP"
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacMunicipioAcid " & CRRotinas.fTpDado(10, 80, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(76)
        GoTo Continuar
L_76:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacEspLocAcid " & CRRotinas.fTpDado(10, 100, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(77)
        GoTo Continuar
L_77:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacTestem1Nome " & CRRotinas.fTpDado(10, 80, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(78)
        GoTo Continuar
L_78:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacTestem2Nome " & CRRotinas.fTpDado(10, 80, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(79)
        GoTo Continuar
L_79:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacTestem1Rua " & CRRotinas.fTpDado(10, 80, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(80)
        GoTo Continuar
L_80:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacTestem2Rua " & CRRotinas.fTpDado(10, 80, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(81)
        GoTo Continuar
L_81:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        ' hacAgCauAcid and hacAgCauDoe have no digit suffix. They are distinct from the
        ' hacAgCauAcid1 to 3 and hacAgCauDoe1 to 3 columns added at L_74.
        sSQL = sSQL & "hacAgCauAcid " & CRRotinas.fTpDado(10, 250, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(82)
        GoTo Continuar
L_82:
        sSQL = "ALTER TABLE HIST_ACIDTRAB_DOENCA_OCUP" & sAlt & sAP
        sSQL = sSQL & "hacAgCauDoe " & CRRotinas.fTpDado(10, 250, False, 2)
        sSQL = sSQL & sFP

        Pilha.Push(83)
        GoTo Continuar
L_83:
        ' The first of four child tables keyed by hacCodPessoa, hacDataInicioAfast and
        ' hacTipoAfastamento plus a 10-character code, here hacCodParteAtingida. Each code can
        ' appear once per such record.
        If Not CRRotinas.fSeJaExisteTabela("HIST_ACID_DOENCA_PART_ATING") Then
            sProcesso = "Criando HIST_ACID_DOENCA_PART_ATING"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_ACID_DOENCA_PART_ATING ("
            sSQL = sSQL & "hacCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "hacDataInicioAfast " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "hacTipoAfastamento " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "hacCodParteAtingida " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "Constraint PK_HSTACDOPRATG "
            sSQL = sSQL & "Primary Key(hacCodPessoa, hacDataInicioAfast, hacTipoAfastamento, hacCodParteAtingida)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(84)
            GoTo Continuar
        End If

L_84:
        ' Same three leading key columns as the step before, with hacCodAgCausadorAcid as the
        ' fourth.
        If Not CRRotinas.fSeJaExisteTabela("HIST_ACID_DOENCA_AGC_ACID") Then
            sProcesso = "Criando HIST_ACID_DOENCA_AGC_ACID"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_ACID_DOENCA_AGC_ACID ("
            sSQL = sSQL & "hacCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "hacDataInicioAfast " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "hacTipoAfastamento " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "hacCodAgCausadorAcid " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "Constraint PK_HSTACDOAGCAU "
            sSQL = sSQL & "Primary Key(hacCodPessoa, hacDataInicioAfast, hacTipoAfastamento, hacCodAgCausadorAcid)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(85)
            GoTo Continuar
        End If

L_85:
        ' Same three leading key columns, with hacCodAgCausadorDoenca as the fourth and its own
        ' constraint name.
        If Not CRRotinas.fSeJaExisteTabela("HIST_ACID_DOENCA_AGC_DOENCA") Then
            sProcesso = "Criando HIST_ACID_DOENCA_AGC_DOENCA"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_ACID_DOENCA_AGC_DOENCA ("
            sSQL = sSQL & "hacCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "hacDataInicioAfast " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "hacTipoAfastamento " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "hacCodAgCausadorDoenca " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "Constraint PK_HSTDOAGCAUDO "
            sSQL = sSQL & "Primary Key(hacCodPessoa, hacDataInicioAfast, hacTipoAfastamento, hacCodAgCausadorDoenca)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(86)
            GoTo Continuar
        End If

L_86:
        ' Same three leading key columns, with hacCodNatLesao as the fourth, sized like the
        ' NATLESAO key.
        If Not CRRotinas.fSeJaExisteTabela("HIST_ACID_DOENCA_NAT_LESAO") Then
            sProcesso = "Criando HIST_ACID_DOENCA_NAT_LESAO"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE HIST_ACID_DOENCA_NAT_LESAO ("
            sSQL = sSQL & "hacCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
            sSQL = sSQL & "hacDataInicioAfast " & CRRotinas.fTpDado(8, 0, True, 0)
            sSQL = sSQL & "hacTipoAfastamento " & CRRotinas.fTpDado(10, 2, True, 0)
            sSQL = sSQL & "hacCodNatLesao " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "Constraint PK_HSTACNATLESAO "
            sSQL = sSQL & "Primary Key(hacCodPessoa, hacDataInicioAfast, hacTipoAfastamento, hacCodNatLesao)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(87)
            GoTo Continuar
        End If

L_87:
        ' Nineteen columns checked through hafESTpAcidenteTransito, with hafESIndEfeitoRetroativo
        ' closing the list in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESTpAcidenteTransito") Then
            sProcesso = "Alterando HIST_AFASTAMENTO"
            sSQL = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            sSQL = sSQL & "hafESTpAcidenteTransito " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESQtdDiasAfastamento " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESCodMedico " & CRRotinas.fTpDado(4, 0, False, 3)
            sSQL = sSQL & "hafESUFCRM " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hafESCessaoCNPJCessionario " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hafESCessaoInfoOnus " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESMSindCNPJSindicato " & CRRotinas.fTpDado(10, 20, False, 3)
            sSQL = sSQL & "hafESMSindInfoOnus " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESEstIndEstabilidade " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESEstDtIniEstabilidade " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "hafESEstCodMotivoEstabilidade " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESEstObservacao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hafESEstObservacao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hafESEstObservacao3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hafESEstObservacao4 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "hafESIndAlteracao " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "hafESDtAltMotivo " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "hafESCodMotivoAnterior " & CRRotinas.fTpDado(10, 2, False, 3)
            sSQL = sSQL & "hafESIndEfeitoRetroativo " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(88)
            GoTo Continuar
        End If

L_88:
        ' Six columns checked through cipESDataIniEstabilidade, with cipESIndEstabilidade last in
        ' mode 4.
        If Not CRRotinas.fSeJaExisteColuna("SAU_CIPA_MEMBRO", "cipESDataIniEstabilidade") Then
            sProcesso = "Alterando SAU_CIPA_MEMBRO"
            sSQL = "ALTER TABLE SAU_CIPA_MEMBRO" & sInc & sAP
            sSQL = sSQL & "cipESDataIniEstabilidade " & CRRotinas.fTpDado(8, 0, False, 3)
            sSQL = sSQL & "cipESObservacao1 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cipESObservacao2 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cipESObservacao3 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cipESObservacao4 " & CRRotinas.fTpDado(10, 250, False, 3)
            sSQL = sSQL & "cipESIndEstabilidade " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(89)
            GoTo Continuar
        End If

L_89:
        ' A single column in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("SAU_LOT_CARGO_RISCO", "slrESTpCondicao") Then
            sProcesso = "Alterando SAU_LOT_CARGO_RISCO"
            sSQL = "ALTER TABLE SAU_LOT_CARGO_RISCO" & sInc & sAP
            sSQL = sSQL & "slrESTpCondicao " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(90)
            GoTo Continuar
        End If
L_90:
        ' Five columns checked through eqiESReqEPIMedProtecao, with eqiESReqEPIHigienizacao last
        ' in mode 4.
        If Not CRRotinas.fSeJaExisteColuna("EQUIPAMENTO", "eqiESReqEPIMedProtecao") Then
            sProcesso = "Alterando EQUIPAMENTO"
            sSQL = "ALTER TABLE EQUIPAMENTO" & sInc & sAP
            sSQL = sSQL & "eqiESReqEPIMedProtecao " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "eqiESReqEPICodFuncionamento " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "eqiESReqEPIPrazoValidade " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "eqiESReqEPIPeriodoTroca " & CRRotinas.fTpDado(3, 0, False, 3)
            sSQL = sSQL & "eqiESReqEPIHigienizacao " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(91)
            GoTo Continuar
        End If
L_91:
        ' Two columns with the same sizes as pfuESCodCateg and pfuESGrauExp.
        If Not CRRotinas.fSeJaExisteColuna("HIST_COD_GFIP", "hcgESCodCateg") Then
            sProcesso = "Alterando HIST_COD_GFIP"
            sSQL = "ALTER TABLE HIST_COD_GFIP" & sInc & sAP
            sSQL = sSQL & "hcgESCodCateg " & CRRotinas.fTpDado(10, 3, False, 3)
            sSQL = sSQL & "hcgESGrauExp " & CRRotinas.fTpDado(3, 0, False, 4)
            sSQL = sSQL & sFP

            Pilha.Push(92)
            GoTo Continuar
        End If

L_92:
        ' The last step. The Else jumps to EndUpdates, which is also where 93 leads, so the
        ' created and the existing cases end at the same place.
        If Not CRRotinas.fSeJaExisteTabela("ESTAGAT") Then
            sProcesso = "Criando ESTAGAT"
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ESTAGAT ("
            sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 50, False, 0)
            sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
            sSQL = sSQL & "Constraint PK_ESTAGAT "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"

            If CRRotinas.mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Pilha.Push(93)
            GoTo Continuar
        Else
            GoTo EndUpdates
        End If

EndUpdates:

        ' fSvcPack593A runs first, and fSvcPack593AA runs only when fSvcPack593A returns an empty
        ' string. A non-empty result from either goes straight to Terminar, skipping the final
        ' progress call, and is returned as is.
        fSvcPack593 = fSvcPack593A()

        If fSvcPack593 = "" Then fSvcPack593 = fSvcPack593AA()
        If fSvcPack593 <> "" Then GoTo Terminar

        ' Reached only when both calls returned an empty string. It sets the bar to 100 whatever
        ' iSeq reached.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)

        ' An empty result marks this path. The other ways out return text: Erro's message, or the
        ' result of fSvcPack593A or fSvcPack593AA.
        fSvcPack593 = ""

Terminar:
        ' Every way out passes here: the normal end, a non-empty result from the two later
        ' functions, and the user stopping at Erro.
        CRRotinas.oProg.CR_Termina()

        ' Keeps the normal path from running into the labels below, which are reached only by GoTo
        ' or Resume.
        Exit Function

Erro:
        ' The message is laid out as "(number)-description", then "Processo: " with the caption
        ' and then the statement, each on its own line. This shows which step failed and its SQL.
        sMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' Yes resumes at the statement after the one that failed. Inside Continuar that is the
        ' line after Execute, so a failed step is still counted and the chain goes on to the next
        ' label.
        If VBLibrary.VB6Methods.MsgBox6(sMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        ' No makes the message the result. Statements already executed are not reverted by
        ' anything in this function.
        fSvcPack593 = sMsg

        ' Resume, rather than GoTo, clears the pending error before jumping to Terminar.
        Resume Terminar

Continuar:

        ' Every statement run through Continuar is first handed to AtualizaPostgres, whatever the
        ' server class. The copy statements in Proximo and Update are not.
        CRRotinas.AtualizaPostgres(sSQL)

        ' Runs the statement on the CRRotinas ADO connection. A failure jumps to Erro while sSQL
        ' still holds this statement.
        CRRotinas.mHdlADO.Execute(sSQL)

        ' Only class 0 looks for the CREATE prefix. ALTER statements do not contain it, so InStr
        ' returns 0 and the name handling is skipped.
        If CRRotinas.mClasseBD = 0 Then
            iPos1 = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")

            ' For every CREATE built here iPos1 is 1, since each statement starts with the prefix.
            If iPos1 <> 0 Then
                ' The first "(" in each CREATE here is the one that opens the column list right
                ' after the table name.
                iPos2 = InStr(sSQL, "(")
                ' The slice starts right after the CREATE prefix and uses the first "(" as its end,
                ' and Trim removes the surrounding spaces.
                sTabAux = Trim(Mid(sSQL, iPos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))

                ' Example: with the prefix of length P at position 1 and "(" at position Q, Mid
                ' takes Q-1-P characters from position P+1. For RBSOCIAL that is " RBSOCIAL ",
                ' which Trim turns into RBSOCIAL before the call.
                Call CRRotinas.sSetPermiteStrNula(sTabAux)
            End If
        End If

        ' Incremented once for each statement run through Continuar. On a database that lacks
        ' PARAMETRO_ESOCIAL_FILIAL, the first CREATE brings iSeq to 1 and the bar to about 1.10
        ' percent.
        iSeq = iSeq + 1

        ' The percent is iSeq times 100/91. On class 0 with every checked object already present,
        ' the 16 unchecked ALTERs still run, so the bar stops near 17.58 before EndUpdates sets it
        ' to 100.
        iPos1 = CRRotinas.oProg.CR_SetProgresso(sProcesso, iSeq * dProgresso)

        ' Lets the user interface repaint between statements.
        VBLibrary.VB6Methods.DoEvents6()

        ' Continuar always leaves through Retornar, which pops the number its caller pushed.
        GoTo Retornar

Proximo:
        ' For LOCALATG this reads "INSERT INTO LOCALATG SELECT * FROM T_LOCALATG", with no column
        ' list on either side.
        sSQL = "INSERT INTO " & sTabela & " SELECT * FROM T_" & sTabela

        CRRotinas.mHdlADO.Execute(sSQL)
        ' Proximo counts no step and moves no bar. After dropping the copy it goes back through
        ' Retornar, which pops 50.
        CRRotinas.mHdlADO.Execute("DROP TABLE T_" & sTabela)

        VBLibrary.VB6Methods.DoEvents6()
        ' Like Continuar, Proximo hands control back only through Retornar.
        GoTo Retornar

Update:

        ' Class 1 copies with CREATE TABLE ... AS SELECT and then empties the original with
        ' DELETE. LOCALATG and its key constraint thus stay defined for the ALTERs at L_46 and
        ' L_47.
        If CRRotinas.mClasseBD = 1 Then
            sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE T_" & sTabela & " AS SELECT * FROM " & sTabela
            CRRotinas.mHdlADO.Execute(sSQL)
            CRRotinas.mHdlADO.Execute("DELETE FROM " & sTabela)
        Else
            ' The other classes copy with SELECT INTO and drop the original. That is why L_46
            ' sends them to L_48 to recreate the table. Class 0 never reaches Update.
            sSQL = "SELECT * INTO T_" & sTabela & " FROM " & sTabela
            CRRotinas.mHdlADO.Execute(sSQL)
            CRRotinas.mHdlADO.Execute("DROP TABLE " & sTabela)
        End If

        ' Update has no jump of its own and falls straight through into Retornar.
        VBLibrary.VB6Methods.DoEvents6()

' Continuar and Proximo jump here, and Update falls through. The popped number decides
' where the sequence goes next.
Retornar:
        ' Every jump to Continuar, Proximo or Update comes right after a Push. An empty
        ' stack here means some jump skipped its Push, so error 3 is raised and handled by
        ' Erro.
        If Pilha.Count = 0 Then Err.Raise(3)

        ' Most Cases map n to L_n, with the two exceptions below, and 93 leads to EndUpdates. A
        ' pushed number with no Case would leave the Select and reach End Function without passing
        ' Terminar, so every new Push needs a Case here.
        Select Case Pilha.Pop()
            Case 1
                GoTo L_1
            Case 2
                GoTo L_2
            Case 3
                GoTo L_3
            Case 4
                GoTo L_4
            Case 5
                GoTo L_5
            Case 6
                GoTo L_6
            Case 7
                GoTo L_7
            Case 8
                GoTo L_8
            Case 9
                GoTo L_9
            Case 10
                GoTo L_10
            Case 11
                GoTo L_11
            Case 12
                GoTo L_12
            Case 13
                GoTo L_13
            Case 14
                GoTo L_14
            Case 15
                GoTo L_15
            Case 16
                GoTo L_16
            Case 17
                GoTo L_17
            Case 18
                GoTo L_18
            Case 19
                GoTo L_19
            Case 20
                GoTo L_20
            Case 21
                GoTo L_21
            Case 22
                GoTo L_22
            Case 23
                GoTo L_23
            Case 24
                GoTo L_24
            Case 25
                GoTo L_25
            Case 26
                GoTo L_26
            Case 27
                GoTo L_27
            Case 28
                GoTo L_28
            Case 29
                GoTo L_29
            Case 30
                GoTo L_30
            Case 31
                GoTo L_31
            Case 32
                GoTo L_32
            Case 33
                GoTo L_33
            Case 34
                GoTo L_34
            Case 35
                GoTo L_35
            Case 36
                GoTo L_36
            Case 37
                GoTo L_37
            Case 38
                GoTo L_38
            Case 39
                GoTo L_39
            Case 40
                GoTo L_40
            Case 41
                GoTo L_41
            Case 42
                GoTo L_42
            Case 43
                GoTo L_43
            Case 44
                GoTo L_44
            ' 45 skips L_45 to L_49. On class 0 both LOCALATG columns were altered in place, so no
            ' copy is needed.
            Case 45
                GoTo L_50
            Case 46
                GoTo L_46
            Case 47
                GoTo L_47
            ' 48 goes to L_49, not L_48. On class 1 the table was kept and altered, so the
            ' recreate is skipped and only the copy back remains.
            Case 48
                GoTo L_49
            ' 49 follows the recreate at L_48 on the other classes and joins the class 1 path at
            ' L_49.
            Case 49
                GoTo L_49
            Case 50
                GoTo L_50
            Case 51
                GoTo L_51
            Case 52
                GoTo L_52
            Case 53
                GoTo L_53
            Case 54
                GoTo L_54
            Case 55
                GoTo L_55
            Case 56
                GoTo L_56
            Case 57
                GoTo L_57
            Case 58
                GoTo L_58
            Case 59
                GoTo L_59
            Case 60
                GoTo L_60
            Case 61
                GoTo L_61
            Case 62
                GoTo L_62
            Case 63
                GoTo L_63
            Case 64
                GoTo L_64
            Case 65
                GoTo L_65
            Case 66
                GoTo L_66
            Case 67
                GoTo L_67
            Case 68
                GoTo L_68
            Case 69
                GoTo L_69
            Case 70
                GoTo L_70
            Case 71
                GoTo L_71
            Case 72
                GoTo L_72
            Case 73
                GoTo L_73
            Case 74
                GoTo L_74
            Case 75
                GoTo L_75
            Case 76
                GoTo L_76
            Case 77
                GoTo L_77
            Case 78
                GoTo L_78
            Case 79
                GoTo L_79
            Case 80
                GoTo L_80
            Case 81
                GoTo L_81
            Case 82
                GoTo L_82
            Case 83
                GoTo L_83
            Case 84
                GoTo L_84
            Case 85
                GoTo L_85
            Case 86
                GoTo L_86
            Case 87
                GoTo L_87
            Case 88
                GoTo L_88
            Case 89
                GoTo L_89
            Case 90
                GoTo L_90
            Case 91
                GoTo L_91
            Case 92
                GoTo L_92
            ' 93 is pushed only by the ESTAGAT step, the last in the chain.
            Case 93
                GoTo EndUpdates
        End Select

    End Function
End Module
