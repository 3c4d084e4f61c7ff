' Two schema-update steps for a database upgrade, each run inside a progress window. Each function
' checks whether its new columns exist, adds them with ALTER TABLE and then fills them with UPDATE
' statements. Every statement goes through one shared block at Linha_Executa. That block is
' reached by GoTo, so the caller pushes a number on the local Stack pilha first, and the block
' pops it to choose where to continue, much like a GoSub return. Errors go to a handler that lets
' the user continue or stop; the result is an empty string on success, otherwise the error text.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CRLib80
Imports VBLibrary

Partial Module Pack1

    Public Function fSvcPack605() As String
        '***********************************************************************
        'Data          : 20/08/2004
        '***********************************************************************
        Dim pilha As New Stack(Of Integer)
        ' Any failure from here on, including the tablespace prompt and every SQL statement, lands
        ' in Linha_Erro.
        On Error GoTo Linha_Erro
        Dim I_Sql As String = ""
        Dim sOperacao As String = ""
        Dim hdlRsTabela As ADODB.Recordset
        Dim iPosIni As Short
        Dim iPosFim As Short
        Dim sTabelaCriar As String = ""
        Dim sErro As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""

        Dim sInc As String = ""
        Dim sFP As String = ""
        Dim dContador As Double
        Dim iProgress As Short

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 605"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed statement sets the progress bar to iProgress times dContador; with 100
        ' here the first statement already reports 100.
        dContador = 100
        iProgress = 0

        oProg.CR_SetProgresso("Verificação", dContador * 1)
        VB6Methods.DoEvents6()
        ' When mClasseBD is 1 and either tablespace name is blank, the modal SPTablespace form
        ' asks for them; if gfTSStatus stays False, the function returns the message before any
        ' SQL runs.
        If (mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = ""))) Then
            sOperacao = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                fSvcPack605 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' sInc, sAP and sFP are filled here and wrap the column definitions of each ALTER TABLE
        ' below.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' When DataFim is missing, both new columns are added in one statement, and return code 1
        ' leads to Linha_Abre_Parametros so that existing rows get DataFim computed. When DataFim
        ' exists, that backfill is skipped and only DataAntecedencia is checked.
        If Not fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "DataFim") Then
            sOperacao = "Alterando WEB_AVALDESEMP_PARAMETRO"
            I_Sql = "ALTER TABLE WEB_AVALDESEMP_PARAMETRO" & sInc & sAP
            I_Sql = I_Sql & "DataFim " & fTpDado(8, 0, False, 3)
            I_Sql = I_Sql & "DataAntecedencia " & fTpDado(8, 0, False, 4)
            I_Sql = I_Sql & sFP

            pilha.Push(1)
            GoTo Linha_Chama_Executa
        Else
            GoTo Linha_Verifica_Antecedencia
        End If
Linha_Abre_Parametros:
        I_Sql = "SELECT Edicao, CodNivel, Periodo, Prazo, " & _
                "DataInicio " & _
                "FROM WEB_AVALDESEMP_PARAMETRO"
        ' Reads the parameter rows; the loop below issues one UPDATE per row, keyed by Edicao,
        ' CodNivel and Periodo.
        hdlRsTabela = mHdlADO.Execute(I_Sql, , 0)
        GoTo Linha_Processa_Parametros_Fim

Linha_Processa_Parametros:
        ' A null Prazo counts as zero days, so DataFim equals DataInicio; with Prazo 30, DataFim
        ' is 30 days after DataInicio. Prazo passes through the Short iPosIni, so it must fit that
        ' range.
        iPosIni = If(VB6VariantMethods.IsNull6(hdlRsTabela.Fields("Prazo").Value), 0, hdlRsTabela.Fields("Prazo").Value)
        I_Sql = "UPDATE WEB_AVALDESEMP_PARAMETRO SET "
        I_Sql = I_Sql & "DataFim = " & oLib.CR_fFormatDataEdit(VB6VariantMethods.DateAdd6("d", iPosIni, hdlRsTabela.Fields("DataInicio").Value), mClasseBD, "")
        I_Sql = I_Sql & " WHERE "
        ' Edicao is a text key, so embedded single quotes are doubled; CodNivel and Periodo go in
        ' unquoted as numbers.
        I_Sql &= "Edicao = '" & Replace(hdlRsTabela.Fields("Edicao").Value & "", "'", "''") & "'"
        I_Sql = I_Sql & " AND "
        I_Sql &= "CodNivel = " & hdlRsTabela.Fields("CodNivel").Value
        I_Sql = I_Sql & " AND "
        I_Sql &= "Periodo = " & hdlRsTabela.Fields("Periodo").Value
        ' Return code 2 brings control back to Linha_Processa_Parametros_Avanca after the UPDATE
        ' runs, to move to the next row.
        pilha.Push(2)
        GoTo Linha_Chama_Executa
Linha_Processa_Parametros_Avanca:
        hdlRsTabela.MoveNext()
Linha_Processa_Parametros_Fim:
        ' An empty table goes straight on to the DataAntecedencia check.
        If Not hdlRsTabela.EOF Then
            GoTo Linha_Processa_Parametros
        End If
Linha_Verifica_Antecedencia:
        ' Once the combined ALTER has run, this column exists and the jump to Linha_Setando_Versao
        ' is taken; it is added alone only when DataFim existed but DataAntecedencia did not.
        If Not fSeJaExisteColuna("WEB_AVALDESEMP_PARAMETRO", "DataAntecedencia") Then
            sOperacao = "Alterando WEB_AVALDESEMP_PARAMETRO"
            I_Sql = "ALTER TABLE WEB_AVALDESEMP_PARAMETRO" & sInc & sAP
            I_Sql = I_Sql & "DataAntecedencia " & fTpDado(8, 0, False, 4)
            I_Sql = I_Sql & sFP
            ' Falls through to Linha_Chama_Executa; return code 3 then finishes at
            ' Linha_Setando_Versao.
            pilha.Push(3)
        Else
            GoTo Linha_Setando_Versao
        End If
Linha_Chama_Executa:
        GoTo Linha_Executa
Linha_Setando_Versao:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack605 = ""
Linha_Final_Depois:

        ' hdlRsTabela stays Nothing when the backfill never ran, so it is closed only if it was
        ' opened.
        If Not hdlRsTabela Is Nothing Then
            If (hdlRsTabela.State And ObjectStateEnum.adStateOpen) <> 0 Then hdlRsTabela.Close()
        End If
        hdlRsTabela = Nothing
        oProg.CR_Termina()
        Exit Function

Linha_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                "Processo: " & sOperacao & vbCrLf & _
                I_Sql
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues after the failing statement; if that was the Execute in
            ' Linha_Executa, the progress update and stack pop still run, so the update carries on
            ' with the next step.
            Resume Next
        Else
            fSvcPack605 = sErro
            Resume Linha_Final_Depois
        End If
Linha_Executa:
        ' Shared block for every statement: entered only by GoTo, it leaves by popping the return
        ' code the caller pushed.
        AtualizaPostgres(I_Sql)
        mHdlADO.Execute(I_Sql)
        If mClasseBD = 0 Then
            ' For a CREATE TABLE on class 0, the table name is the text between the CREATE ...
            ' TABLE marker and the first parenthesis. With mTableComplemento X and "CREATE X TABLE
            ' ABC (", the marker is 14 characters long and iPosFim is 20. Mid then reads 5
            ' characters from position 15, which trims to ABC.
            iPosIni = InStr(I_Sql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni <> 0 Then
                iPosFim = InStr(I_Sql, "(")
                sTabelaCriar = Trim(Mid$(I_Sql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabelaCriar)
            End If
        End If
        iProgress = iProgress + 1
        iPosIni = oProg.CR_SetProgresso(sOperacao, iProgress * dContador)
        VB6Methods.DoEvents6()
        ' An empty stack means the block was reached without a return code, so error 3 is raised
        ' into Linha_Erro instead of popping.
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes map to labels: 1 after the combined ALTER, 2 after a row UPDATE, 3 after the lone
        ' DataAntecedencia ALTER.
        Select Case pilha.Pop

            Case 1
                GoTo Linha_Abre_Parametros
            Case 2
                GoTo Linha_Processa_Parametros_Avanca
            Case 3
                GoTo Linha_Setando_Versao
        End Select
    End Function

    Public Function fSvcPack606() As String
        '***********************************************************************
        'Data          : 20/08/2004
        '***********************************************************************
        Dim pilha As New Stack(Of Integer)
        On Error GoTo Linha_Erro
        Dim I_Sql As String = ""
        Dim sOperacao As String = ""
        Dim iPosIni As Short
        Dim iPosFim As Short
        Dim sTabelaCriar As String = ""
        Dim sErro As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""

        Dim sInc As String = ""
        Dim sFP As String = ""
        Dim dContador As Double
        Dim iProgress As Short

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 606"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' At most two statements run here, so progress reads 50 after the ALTER and 100 after the
        ' UPDATE.
        dContador = 100 / 2
        iProgress = 0

        oProg.CR_SetProgresso("Verificação", dContador * 1)
        VB6Methods.DoEvents6()
        If (mClasseBD = 1 And ((gsTSDADOS = "") Or (gsTSINDEX = ""))) Then
            sOperacao = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                fSvcPack606 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' Only finCodigoIdentificacao is tested; when it exists, the whole step, including
        ' finCodigoIdentificacaoTipo, is skipped. Otherwise both columns are added together, and
        ' return code 1 leads to the UPDATE.
        If Not fSeJaExisteColuna("FICHAFINANC_DETALHE_BENEF", "finCodigoIdentificacao") Then
            sOperacao = "Alterando FICHAFINANC_DETALHE_BENEF"
            'FICHAFINANC_DETALHE_BENEF
            I_Sql = "ALTER TABLE FICHAFINANC_DETALHE_BENEF" & sInc & sAP
            I_Sql = I_Sql & "finCodigoIdentificacao " & fTpDado(10, 10, False, 3)
            I_Sql = I_Sql & "finCodigoIdentificacaoTipo " & fTpDado(3, 0, False, 4)
            I_Sql = I_Sql & sFP

            pilha.Push(1)
            GoTo Linha_Processa_FICHAFINANC_DETALHE_BENEF
        Else
            GoTo Linha_Setando_Versao
        End If
Linha_Atualiza_Tipo:
        ' Rows whose new type column is null get 0.
        I_Sql = "UPDATE FICHAFINANC_DETALHE_BENEF SET "
        I_Sql = I_Sql & "finCodigoIdentificacaoTipo = 0"
        I_Sql = I_Sql & " WHERE "
        I_Sql = I_Sql & "finCodigoIdentificacaoTipo IS NULL"
        ' Execution falls through the empty Linha_Processa_FICHAFINANC_DETALHE_BENEF label into
        ' Linha_Executa, and return code 2 ends at Linha_Setando_Versao.
        pilha.Push(2)

Linha_Processa_FICHAFINANC_DETALHE_BENEF:

        GoTo Linha_Executa
Linha_Setando_Versao:
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack606 = ""

Linha_Final_Depois:
        ' No recordset is opened in this function, so only the progress window is closed.
        oProg.CR_Termina()
        Exit Function

Linha_Erro:
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                "Processo: " & sOperacao & vbCrLf & _
                I_Sql
        If VB6Methods.MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        Else
            fSvcPack606 = sErro
            Resume Linha_Final_Depois
        End If
Linha_Executa:
        AtualizaPostgres(I_Sql)
        mHdlADO.Execute(I_Sql)
        If mClasseBD = 0 Then
            iPosIni = InStr(I_Sql, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni <> 0 Then
                iPosFim = InStr(I_Sql, "(")
                sTabelaCriar = Trim(Mid$(I_Sql, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPosFim - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTabelaCriar)
            End If
        End If
        iProgress = iProgress + 1
        iPosIni = oProg.CR_SetProgresso(sOperacao, iProgress * dContador)
        VB6Methods.DoEvents6()
        ' Error 3 is raised if the block is reached with no return code.
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case pilha.Pop

            Case 1
                GoTo Linha_Atualiza_Tipo

            Case 2
                GoTo Linha_Setando_Versao
        End Select
    End Function
End Module
