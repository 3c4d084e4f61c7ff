' Brings the database schema up to update 526 by adding missing columns to existing tables and
' creating missing tables, while reporting each step through CRRotinas.oProg. fSvcPack526 walks
' through 27 numbered steps in a fixed order. Each step first asks CRRotinas whether its column or
' table already exists, and only if it is missing builds one ALTER or CREATE statement in sSQL.
' Running the statement is shared code: the step pushes its number on Pilha and jumps to procapos,
' which executes it, advances the progress bar and pops the number to jump back to the label after
' that step. The function returns an empty string on success and an error or tablespace message
' otherwise, calling CR_Termina before it leaves.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Partial Module Pack1
	
	Public Function fSvcPack526() As String
        ' Pilha works as a return address for the shared execution block at procapos. It holds the
        ' number of the step whose statement is waiting to run, so procapos knows which label to
        ' jump back to.
        Dim Pilha As New Stack(Of Integer)
        ' The handler covers the whole function, including the shared execution block. A failing
        ' Execute therefore lands in tratar_erro with sEtapa and sSQL still describing the step
        ' that failed.
        On Error GoTo tratar_erro
		
		' sSQL keeps the last statement built, even after it has run, so the error text in
		' tratar_erro can show it.
		Dim sSQL As String
		Dim Pos1, Pos2 As Short
		' sEtapa names the current step. It is shown as the progress caption in procapos and in
		' the error message.
		Dim sEtapa As String
		Dim sTabela As String
		Dim sErro As String
		Dim iContaItens As Short
		Dim dPerc As Double
		
		' In VB.NET all four variables are String, not only the last.
		Dim sInc, sFP, sAP, sAlt As String
		
		
		sSQL = ""
		
		' The progress display is set up before any check runs: window title, process caption, and
		' the two flags turned off.
		With CRRotinas.oProg
			
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 526"
			.CR_iTituloProcesso = "Atualizando tabelas..."
			
		End With 
		
		' 27 is the number of step labels, so each executed statement adds one share of about
		' 3.7037. For example, after five executed statements the bar shows about 18.52.
		dPerc = 100 / 27
		iContaItens = 0
		
		' One share is shown before any work starts, so the bar is not empty while the tablespace
		' check and the first lookups run.
		CRRotinas.oProg.CR_SetProgresso("Verificação", dPerc * 1)
		VB6Methods.DoEvents6()
		
		' Tablespace names are asked for only when mClasseBD is 1 and at least one of gsTSDADOS or
		' gsTSINDEX is empty. Every CREATE step below appends both names for that class, so they
		' must be filled before any CREATE runs.
		If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
			
			sEtapa = "Solicitação Tablespaces"
			
			' The result of the form is read afterwards from CRRotinas.gfTSStatus, not from the
			' call itself.
			SPTablespace.Show(1, Nothing)
			
			' Declining to give the tablespaces ends the update before any statement runs. The
			' returned text tells the caller why, and CR_Termina is called here because this path
			' skips finaliza.
			If Not CRRotinas.gfTSStatus Then
				fSvcPack526 = "Tablespaces não informadas!"
				CRRotinas.oProg.CR_Termina()
				Exit Function
			End If
		End If
		
		' Fills the ALTER fragments. sInc and sAP go between the table name and the first
		' column, and sFP closes the statement.
		CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)
		
		' Each step checks first, so running the update again only applies what is still missing.
		' A step whose change is already present costs nothing and does not advance the progress
		' count.
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuRequisVaga") Then
			sEtapa = "Alterando PESSOA_FUNC"
			
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			' Across this function, the last argument of fTpDado follows one pattern: 2 for a lone
			' column added by ALTER, 3 for each column but the last of a multi-column ALTER, 4 for
			' that last one, and 0 inside CREATE TABLE. New columns should keep the same pattern.
			sSQL = sSQL & "pfuRequisVaga " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            ' The step number pushed here is popped in procapos, which jumps back to label 1 so
            ' the next check follows.
            Pilha.Push(1)
            GoTo fim
		End If
1:
		
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuDireitoBaixada") Then
			sEtapa = "Alterando PESSOA_FUNC"
			
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuDireitoBaixada " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(2)
            GoTo fim
		End If
2:
		
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuAlojar") Then
			sEtapa = "Alterando PESSOA_FUNC"
			
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuAlojar " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(3)
            GoTo fim
		End If
3:
		
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuTipoAlojamento") Then
			sEtapa = "Alterando PESSOA_FUNC"
			
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuTipoAlojamento " & CRRotinas.fTpDado(10, 10, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(4)
            GoTo fim
		End If
4:
		
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_FUNC", "pfuCodAlojamento") Then
			sEtapa = "Alterando PESSOA_FUNC"
			
			sSQL = "ALTER TABLE PESSOA_FUNC" & sInc & sAP
			sSQL = sSQL & "pfuCodAlojamento " & CRRotinas.fTpDado(10, 10, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(5)
            GoTo fim
		End If
5:
		
		' LOTE_INFO_ADM receives the same five columns, with the same fTpDado arguments, that
		' PESSOA_FUNC receives in steps 1 to 5. Each column is checked and added separately.
		If Not CRRotinas.fSeJaExisteColuna("LOTE_INFO_ADM", "liaRequisVaga") Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			
			sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
			sSQL = sSQL & "liaRequisVaga " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(6)
            GoTo fim
		End If
6:
		
		If Not CRRotinas.fSeJaExisteColuna("LOTE_INFO_ADM", "liaDireitoBaixada") Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			
			sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
			sSQL = sSQL & "liaDireitoBaixada " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(7)
            GoTo fim
		End If
7:
		
		If Not CRRotinas.fSeJaExisteColuna("LOTE_INFO_ADM", "liaAlojar") Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			
			sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
			sSQL = sSQL & "liaAlojar " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(8)
            GoTo fim
		End If
8:
		
		If Not CRRotinas.fSeJaExisteColuna("LOTE_INFO_ADM", "liaTipoAlojamento") Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			
			sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
			sSQL = sSQL & "liaTipoAlojamento " & CRRotinas.fTpDado(10, 10, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(9)
            GoTo fim
		End If
9:
		
		If Not CRRotinas.fSeJaExisteColuna("LOTE_INFO_ADM", "liaCodAlojamento") Then
			sEtapa = "Alterando LOTE_INFO_ADM"
			
			sSQL = "ALTER TABLE LOTE_INFO_ADM" & sInc & sAP
			sSQL = sSQL & "liaCodAlojamento " & CRRotinas.fTpDado(10, 10, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(10)
            GoTo fim
		End If
10:
		
		' Only pslCodRequisitante is checked, and the other nine columns are added in the same
		' statement. If the first column exists, the whole step is skipped.
		If Not CRRotinas.fSeJaExisteColuna("RES_PROC_SELETIVO", "pslCodRequisitante") Then
			sEtapa = "Alterando RES_PROC_SELETIVO"
			
			sSQL = "ALTER TABLE RES_PROC_SELETIVO" & sInc & sAP
			sSQL = sSQL & "pslCodRequisitante " & CRRotinas.fTpDado(4, 0, False, 3)
			sSQL = sSQL & "pslPeriodo " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pslTipoSalario " & CRRotinas.fTpDado(10, 1, False, 3)
			sSQL = sSQL & "pslSalario " & CRRotinas.fTpDado(7, 0, False, 3)
			sSQL = sSQL & "pslCodHorario " & CRRotinas.fTpDado(10, 8, False, 3)
			sSQL = sSQL & "pslVagasAdmitidas " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pslCandProcesso " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pslQtdeDisponivel " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pslCandPreAdm " & CRRotinas.fTpDado(3, 0, False, 3)
			' The final column passes 4 instead of 3, matching the pattern described at step 1.
			sSQL = sSQL & "pslVagasDispCPreAdm " & CRRotinas.fTpDado(3, 0, False, 4)
			sSQL = sSQL & sFP
			
            Pilha.Push(11)
            GoTo fim
		End If
11:
		
		' The existence of pcaCodProcSeletivo alone decides whether all the columns below are
		' added in one ALTER statement.
		If Not CRRotinas.fSeJaExisteColuna("PESSOA_CANDIDATO", "pcaCodProcSeletivo") Then
			sEtapa = "Alterando PESSOA_CANDIDATO"
			
			sSQL = "ALTER TABLE PESSOA_CANDIDATO" & sInc & sAP
			sSQL = sSQL & "pcaCodProcSeletivo " & CRRotinas.fTpDado(10, 8, False, 3)
			sSQL = sSQL & "pcaTipoSalario " & CRRotinas.fTpDado(10, 1, False, 3)
			sSQL = sSQL & "pcaCodHorario " & CRRotinas.fTpDado(10, 8, False, 3)
			sSQL = sSQL & "pcaSalario " & CRRotinas.fTpDado(7, 0, False, 3)
			sSQL = sSQL & "pcaDataRecrutamento " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDireitoBaixada " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pcaRequisVaga " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pcaAlojar " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pcaTipoAlojamento " & CRRotinas.fTpDado(10, 10, False, 3)
			sSQL = sSQL & "pcaCodAlojamento " & CRRotinas.fTpDado(10, 10, False, 3)
			sSQL = sSQL & "pcaSituacao " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga1 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga2 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga3 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga4 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga5 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga6 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga7 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga8 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga9 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoVaga10 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaDataSolicDoc " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataRetDoc " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataEncamExames " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaCodClinica " & CRRotinas.fTpDado(10, 8, False, 3)
			sSQL = sSQL & "pcaDataChegadaPrevista " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataRecAso " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataRecAsoArea " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataAdmAprovada " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaCodBancoPgto " & CRRotinas.fTpDado(10, 8, False, 3)
			sSQL = sSQL & "pcaNroDigCCorrente " & CRRotinas.fTpDado(10, 20, False, 3)
			sSQL = sSQL & "pcaObservacaoFase1 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase2 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase3 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase4 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase5 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase6 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase7 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase8 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase9 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoFase10 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaNumeroIF " & CRRotinas.fTpDado(10, 20, False, 3)
			sSQL = sSQL & "pcaDataSolicCracha " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaCracha " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pcaAutorizDirigir " & CRRotinas.fTpDado(3, 0, False, 3)
			sSQL = sSQL & "pcaDataLibCracha " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataEntrFuncArea " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataProtocoloIF " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaDataAssinContr " & CRRotinas.fTpDado(8, 0, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF1 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF2 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF3 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF4 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF5 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF6 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF7 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF8 " & CRRotinas.fTpDado(10, 250, False, 3)
			sSQL = sSQL & "pcaObservacaoSolicIF9 " & CRRotinas.fTpDado(10, 250, False, 3)
			' Only this last column passes 4. All the preceding ones in the statement pass 3.
			sSQL = sSQL & "pcaObservacaoSolicIF10 " & CRRotinas.fTpDado(10, 250, False, 4)
			sSQL = sSQL & sFP
			
            Pilha.Push(12)
            GoTo fim
		End If
12:
		
		' From here on, CREATE steps are decided by fSeJaExisteTabela. Every primary-key column
		' gets True as the third fTpDado argument, and other columns mostly get False.
		If Not CRRotinas.fSeJaExisteTabela("PESSOA_CANDIDATO_TREIN") Then
			sEtapa = "Criando PESSOA_CANDIDATO_TREIN"
			
			' The text "CREATE " & mTableComplemento & " TABLE" is searched for again in procapos
			' to cut out the table name. Changing the spacing or order here would stop that
			' extraction for mClasseBD 0.
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE PESSOA_CANDIDATO_TREIN ("
			sSQL = sSQL & "pctCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "pctCodProcSeletivo " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "pctCodEmpresaCurso " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "pctCodCurso " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "pctDataPriDiaTrein " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "pctDataSegDiaTrein " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "pctSituacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "pctObservacao1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao5 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao6 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao7 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao8 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao9 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pctObservacao10 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_PESCANDTREIN "
			sSQL = sSQL & "Primary Key(pctCodPessoa, pctCodProcSeletivo, pctCodEmpresaCurso, pctCodCurso,pctDataPriDiaTrein)"
			' For mClasseBD 1, the key index goes to gsTSINDEX and the table to gsTSDADOS. In that
			' case the closing parenthesis comes before TABLESPACE; for any other class, only the
			' parenthesis is appended.
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(13)
            GoTo fim
		End If
13:
		
		If Not CRRotinas.fSeJaExisteTabela("PESSOA_CANDIDATO_HIST_SIT") Then
			sEtapa = "Criando PESSOA_CANDIDATO_HIST_SIT"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE PESSOA_CANDIDATO_HIST_SIT ("
			sSQL = sSQL & "pchCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "pchCodProcSeletivo " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "pchDataSituacao " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "pchSituacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_PESCANDHSSIT "
			sSQL = sSQL & "Primary Key(pchCodPessoa, pchCodProcSeletivo, pchDataSituacao)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(14)
            GoTo fim
		End If
14:
		
		If Not CRRotinas.fSeJaExisteTabela("PESSOA_CANDIDATO_HIST_SEL") Then
			sEtapa = "Criando PESSOA_CANDIDATO_HIST_SEL"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE PESSOA_CANDIDATO_HIST_SEL ("
			sSQL = sSQL & "pcpCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "pcpCodProcSeletivo " & CRRotinas.fTpDado(10, 8, True, 0)
			sSQL = sSQL & "pcpDataRecrutamento " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "pcpTipoSalario " & CRRotinas.fTpDado(10, 1, False, 0)
			sSQL = sSQL & "pcpCodHorario " & CRRotinas.fTpDado(10, 8, False, 0)
			sSQL = sSQL & "pcpSalario " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "pcpDireitoBaixada " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "pcpRequisVaga " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "pcpAlojar " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "pcpTipoAlojamento " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "pcpCodAlojamento " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "pcpSituacao " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga5 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga6 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga7 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga8 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga9 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "pcpObservacaoVaga10 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_PESCANDHSSEL "
			' The key holds only two of the three columns that pass True to fTpDado.
			' pcpDataRecrutamento passes True but is not part of the key.
			sSQL = sSQL & "Primary Key(pcpCodPessoa, pcpCodProcSeletivo)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(15)
            GoTo fim
		End If
15:
		
		' TIPOALOJ and BXDBENEF share the same three columns. Only the second fTpDado argument of
		' the key column differs, 10 here and 2 in BXDBENEF.
		If Not CRRotinas.fSeJaExisteTabela("TIPOALOJ") Then
			sEtapa = "Criando TIPOALOJ"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE TIPOALOJ ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 50, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_TIPOALOJ "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(16)
            GoTo fim
		End If
16:
		
		If Not CRRotinas.fSeJaExisteTabela("BXDBENEF") Then
			sEtapa = "Criando BXDBENEF"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE BXDBENEF ("
			sSQL = sSQL & "cadCodDetAssunto " & CRRotinas.fTpDado(10, 2, True, 0)
			sSQL = sSQL & "cadDenominacao " & CRRotinas.fTpDado(10, 50, False, 0)
			sSQL = sSQL & "cadReserva " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_BXDBENEF "
			sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(17)
            GoTo fim
		End If
17:
		
		' The key is CodPessoa alone, so this table holds at most one row per person.
		If Not CRRotinas.fSeJaExisteTabela("BXD_BAIXADA") Then
			sEtapa = "Criando BXD_BAIXADA"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE BXD_BAIXADA ("
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "TpBenef " & CRRotinas.fTpDado(10, 2, False, 0)
			sSQL = sSQL & "DtInicBenef " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtInicDireito " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Valor " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Intervalo " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Baixadas " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Observacao1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_BAIXADA "
			sSQL = sSQL & "Primary Key(CodPessoa)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(18)
            GoTo fim
		End If
18:
		
		' The key is again CodPessoa alone, the same key as BXD_BAIXADA.
		If Not CRRotinas.fSeJaExisteTabela("BXD_BAIXADA_DET") Then
			sEtapa = "Criando BXD_BAIXADA_DET"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE BXD_BAIXADA_DET ("
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "InicDireito " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Compet " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "DtCadastro " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtViagem " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtRetorno " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DiasUteis " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "DtCompensacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtDireitoProx " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtFolga " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Status " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Observacao1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Observacao4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Valor " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "IdSelecao " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "Constraint PK_BAIXADADET "
			sSQL = sSQL & "Primary Key(CodPessoa)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(19)
            GoTo fim
		End If
19:
		
		' Status is part of the key, so one person and start date can have one row for each
		' status.
		If Not CRRotinas.fSeJaExisteTabela("BXD_HIST_BAIXADA") Then
			sEtapa = "Criando BXD_HIST_BAIXADA"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE BXD_HIST_BAIXADA ("
			sSQL = sSQL & "CodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "DtInicDir " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "Status " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "TpBenef " & CRRotinas.fTpDado(10, 2, False, 0)
			sSQL = sSQL & "DtCadastro " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtViagem " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtRetorno " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtCompensacao " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "DtFolga " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "Valor " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "DiasUteis " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Baixadas " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Constraint PK_BAIXADAHIST "
			sSQL = sSQL & "Primary Key(CodPessoa,DtInicDir,Status)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(20)
            GoTo fim
		End If
20:
		
		If Not CRRotinas.fSeJaExisteTabela("BXD_MUNICIPIO") Then
			sEtapa = "Criando BXD_MUNICIPIO"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE BXD_MUNICIPIO ("
			sSQL = sSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "Filial " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "TpBenef " & CRRotinas.fTpDado(10, 2, True, 0)
			sSQL = sSQL & "CodMunicipio " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "Valor " & CRRotinas.fTpDado(7, 0, False, 0)
			sSQL = sSQL & "Constraint PK_MUNBXD "
			sSQL = sSQL & "Primary Key(CodEmpresa,Filial,TpBenef, CodMunicipio)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(21)
            GoTo fim
		End If
21:
		
		' This is a single-column ALTER placed between two groups of CREATE steps. Its position
		' only sets the order of execution.
		If Not CRRotinas.fSeJaExisteColuna("PRESTADOR_BENEFICIO", "prsClinica") Then
			sEtapa = "Alterando PRESTADOR_BENEFICIO"
			
			sSQL = "ALTER TABLE PRESTADOR_BENEFICIO" & sInc & sAP
			sSQL = sSQL & "prsClinica " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(22)
            GoTo fim
		End If
22:
		
		If Not CRRotinas.fSeJaExisteTabela("ALJ_CAD_ALOJAMENTO") Then
			sEtapa = "Criando ALJ_CAD_ALOJAMENTO"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ALJ_CAD_ALOJAMENTO ("
			sSQL = sSQL & "alcCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "alcCodAlojamento " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "alcRazaoSocial " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "alcTipoAlojamento " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "alcNomeFantasia " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "alcTipoEmpresa " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "alcCGCCompleto " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "alcCEINumero " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "alcCPFNumeroDigito " & CRRotinas.fTpDado(10, 15, False, 0)
			sSQL = sSQL & "alcInscrEstadual " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "alcInscrMunicipal " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "alcEndRua " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "alcEndNumero " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "alcEndComplem " & CRRotinas.fTpDado(10, 30, False, 0)
			sSQL = sSQL & "alcEndBairro " & CRRotinas.fTpDado(10, 40, False, 0)
			sSQL = sSQL & "alcEndCidade " & CRRotinas.fTpDado(10, 40, False, 0)
			sSQL = sSQL & "alcEndEstado " & CRRotinas.fTpDado(10, 2, False, 0)
			sSQL = sSQL & "alcEndCEP " & CRRotinas.fTpDado(10, 8, False, 0)
			sSQL = sSQL & "alcTelefone " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "alcRamal " & CRRotinas.fTpDado(10, 10, False, 0)
			sSQL = sSQL & "alcFax " & CRRotinas.fTpDado(10, 20, False, 0)
			sSQL = sSQL & "alcNomeContato " & CRRotinas.fTpDado(10, 70, False, 0)
			sSQL = sSQL & "alcReserva " & CRRotinas.fTpDado(10, 30, False, 0)
			sSQL = sSQL & "alcEmail " & CRRotinas.fTpDado(10, 100, False, 0)
			sSQL = sSQL & "alcNroVagas " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "alcVagasOcup " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "alcNroVagasDisp " & CRRotinas.fTpDado(4, 0, False, 0)
			sSQL = sSQL & "Constraint PK_ALJCADALOJ "
			sSQL = sSQL & "Primary Key(alcCodEmpresa,alcCodAlojamento)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(23)
            GoTo fim
		End If
23:
		
		' CodAlojamento is declared last but is still a key column: it passes True and appears
		' third in the key list.
		If Not CRRotinas.fSeJaExisteTabela("ALJ_CTRL_ALOJAMENTO") Then
			sEtapa = "Criando ALJ_CTRL_ALOJAMENTO"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ALJ_CTRL_ALOJAMENTO ("
			sSQL = sSQL & "CodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "NroEstacao " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "Dia " & CRRotinas.fTpDado(3, 0, True, 0)
			sSQL = sSQL & "Antigo " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Entrada " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "Saida " & CRRotinas.fTpDado(3, 0, False, 0)
			sSQL = sSQL & "CodAlojamento " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "Constraint PK_CTRLALOJ "
			sSQL = sSQL & "Primary Key(CodEmpresa,NroEstacao,CodAlojamento,Dia)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(24)
            GoTo fim
		End If
24:
		
		If Not CRRotinas.fSeJaExisteTabela("ALJ_VINC_ALOJAMENTO") Then
			sEtapa = "Criando ALJ_VINC_ALOJAMENTO"
			
			sSQL = "CREATE " & CRRotinas.mTableComplemento & " TABLE ALJ_VINC_ALOJAMENTO ("
			sSQL = sSQL & "alvCodPessoa " & CRRotinas.fTpDado(4, 0, True, 0)
			sSQL = sSQL & "alvCodEmpresa " & CRRotinas.fTpDado(10, 3, True, 0)
			sSQL = sSQL & "alvCodAlojamento " & CRRotinas.fTpDado(10, 10, True, 0)
			sSQL = sSQL & "alvDataEntrada " & CRRotinas.fTpDado(8, 0, True, 0)
			sSQL = sSQL & "alvDataSaida " & CRRotinas.fTpDado(8, 0, False, 0)
			sSQL = sSQL & "alvObservacao1 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao2 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao3 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao4 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao5 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao6 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao7 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao8 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao9 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "alvObservacao10 " & CRRotinas.fTpDado(10, 250, False, 0)
			sSQL = sSQL & "Constraint PK_ALJVINCALOJ "
			sSQL = sSQL & "Primary Key(alvCodPessoa,alvCodEmpresa,alvCodAlojamento,alvDataEntrada)"
			If CRRotinas.mClasseBD = 1 Then
				sSQL = sSQL & " USING INDEX TABLESPACE " & CRRotinas.gsTSINDEX
				sSQL = sSQL & ") TABLESPACE " & CRRotinas.gsTSDADOS
			Else
				sSQL = sSQL & ")"
			End If
			
            Pilha.Push(25)
            GoTo fim
		End If
25:
		
		If Not CRRotinas.fSeJaExisteColuna("TRN_CURSO", "crsExigido") Then
			sEtapa = "Alterando TRN_CURSO"
			
			sSQL = "ALTER TABLE TRN_CURSO" & sInc & sAP
			sSQL = sSQL & "crsExigido " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(26)
            GoTo fim
		End If
26:
		
		' This is the final step, and both of its branches leave the check chain. If the column is
		' already present, control goes straight to exito. If it is added, the 27 popped in
		' procapos also leads to exito.
		If Not CRRotinas.fSeJaExisteColuna("TRN_CURSO", "crsTreinamento") Then
			sEtapa = "Alterando TRN_CURSO"
			
			sSQL = "ALTER TABLE TRN_CURSO" & sInc & sAP
			sSQL = sSQL & "crsTreinamento " & CRRotinas.fTpDado(3, 0, False, 2)
			sSQL = sSQL & sFP
			
            Pilha.Push(27)
            GoTo fim
        Else
            GoTo exito
        End If

' fim only forwards to procapos. The shared block sits after the error handler, and each step
' reaches it through fim after pushing its number.
fim:
        GoTo procapos

' Reached either after step 27 runs or when its column already exists. The bar is forced to 100
' here even though skipped steps never added their share.
exito:
		
		CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
		
		' An empty string is the success result, and falling through to finaliza calls CR_Termina.
		fSvcPack526 = ""
		
		
' finaliza is the shared exit for success and for a refused continuation in tratar_erro.
finaliza: 

        CRRotinas.oProg.CR_Termina()

        ' Exit Function keeps control from falling into the error handler below.
        Exit Function

tratar_erro: 

        ' The message combines the error number and description, the step caption and the
        ' statement text. If the error comes from a check, sSQL still holds the previous
        ' statement.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sEtapa & vbCrLf & sSQL
        
        ' Answering Yes resumes at the statement after the failing one. For example, if Execute
        ' fails, the rest of procapos still runs: the step is counted, its number is popped, and
        ' the next check follows, so the failed change is simply left out of this run.
        If (VB6Methods.MsgBox6(sErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes) Then
            Resume Next
        End If
        
        ' Answering No returns the message to the caller as the failure result. Resume finaliza
        ' then calls CR_Termina, clears the error and exits.
        fSvcPack526 = sErro
        
        Resume finaliza
procapos:
		
        ' The same statement text is passed to CRRotinas.AtualizaPostgres before it is executed on
        ' mHdlADO. Both receive the exact string built by the step.
        Call CRRotinas.AtualizaPostgres(sSQL)


        ' Any error raised by the statement goes to tratar_erro, where the user can choose to skip
        ' it and continue.
        Call CRRotinas.mHdlADO.Execute(sSQL)


        ' Only for mClasseBD 0 does each newly created table get passed to sSetPermiteStrNula
        ' after it is created.
        If CRRotinas.mClasseBD = 0 Then


            ' Only CREATE statements match here; ALTER steps skip this branch. The table name is
            ' cut out between the matched prefix and the first parenthesis.
            Pos1 = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            ' Only CREATE statements contain the searched prefix, so Pos1 is 0 for every ALTER
            ' step.
            If Pos1 <> 0 Then
                Pos2 = InStr(sSQL, "(")
                ' With a six-character mTableComplemento, the prefix is 19 characters long. In
                ' "CREATE xxxxxx TABLE TIPOALOJ (", Pos1 is 1 and Pos2 is 30, so Mid takes 10
                ' characters from position 20, giving " TIPOALOJ ", and Trim leaves "TIPOALOJ".
                ' The first "(" must directly follow the table name.
                sTabela = Trim(Mid(sSQL, Pos1 + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), Pos2 - Pos1 - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                Call CRRotinas.sSetPermiteStrNula(sTabela)
            End If
        End If


        ' The count grows only for statements that actually ran, including ones whose error the
        ' user chose to skip.
        iContaItens = iContaItens + 1
        ' The value passed is the number of executed statements times dPerc, one share for each of
        ' the 27 statements this update can run, so it stays within 100. Checks that find the change
        ' already present add nothing to the count. Pos1 only receives the return value here.
        Pos1 = CRRotinas.oProg.CR_SetProgresso(sEtapa, iContaItens * dPerc)

        ' Letting pending events run here gives the progress update a chance to appear before the
        ' next check starts.
        VB6Methods.DoEvents6()

        ' Each GoTo fim is preceded by a Push, so the stack normally holds exactly one entry here.
        ' An empty stack raises error 3, which is reported through tratar_erro with the current
        ' step and statement.
        If Pilha.Count = 0 Then
            Err.Raise(3)
        Else
            ' The popped number is the step that just ran, and jumping to the label with the same
            ' number resumes at the next check. For example, step 4 pushes 4, and popping it leads
            ' to label 4 and then to the pfuCodAlojamento check. Step 27 has no following step, so
            ' it goes to exito.
            Select Case Pilha.Pop()
                Case 1
                    GoTo 1
                Case 2
                    GoTo 2
                Case 3
                    GoTo 3
                Case 4
                    GoTo 4
                Case 5
                    GoTo 5
                Case 6
                    GoTo 6
                Case 7
                    GoTo 7
                Case 8
                    GoTo 8
                Case 9
                    GoTo 9
                Case 10
                    GoTo 10
                Case 11
                    GoTo 11
                Case 12
                    GoTo 12
                Case 13
                    GoTo 13
                Case 14
                    GoTo 14
                Case 15
                    GoTo 15
                Case 16
                    GoTo 16
                Case 17
                    GoTo 17
                Case 18
                    GoTo 18
                Case 19
                    GoTo 19
                Case 20
                    GoTo 20
                Case 21
                    GoTo 21
                Case 22
                    GoTo 22
                Case 23
                    GoTo 23
                Case 24
                    GoTo 24
                Case 25
                    GoTo 25
                Case 26
                    GoTo 26
                Case 27
                    GoTo exito
            End Select
        End If
        Return fSvcPack526
		
    End Function
	
End Module
