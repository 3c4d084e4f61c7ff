' Applies database update steps 616, 617 and 618, each returning an empty string when it finishes,
' or a message the caller can show. Each function first prepares the progress window. When
' mClasseBD is 1 and either tablespace global is blank, it asks for the tablespaces through
' SPTablespace. It then checks whether a table or column already exists before building DDL. To
' run a command, a step pushes a return code onto asComando and jumps to the shared executa block,
' which executes the SQL and pops the code to pick the label to continue at. Steps 616 and 617 end
' by replacing their row in SIS_CONTROLE_SERVICO, while 618 only creates its table.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Module Pack1

    Public Function fSvcPack616() As String

        Dim sSQL As String
        Dim iPosParentese As Short
        Dim sNomeTabela As String = ""
        Dim iNroPos As Short
        ' Holds at most one pending return code at a time, pushed just before each GoTo executa
        ' and popped there, so the labels behave like subroutine returns.
        Dim asComando As New Stack(Of Integer)
        Dim sNomeProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim iFase As Short
        Dim vPerc As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        On Error GoTo TrataErro

        sSQL = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 616"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' The initial "Verificação" step therefore shows one third before any command has run.
        vPerc = 100 / 3

        'devido a problema com ativagloba
        iFase = 0
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        ' The form is shown modally, so gfTSStatus is read only after it closes; Exit Function
        ' skips aborta, so the progress window is closed here directly.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack616 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("CST_COBERTURA") Then

            sNomeProcesso = "Criando CST_COBERTURA"
            ' The column definitions are joined with no separator added here. When mClasseBD is 1,
            ' the USING INDEX clause sits inside the parentheses after the key, and the closing
            ' parenthesis is followed by the data tablespace.
            sSQL = "CREATE " & mTableComplemento & " TABLE CST_COBERTURA "
            sSQL = sSQL & "("
            sSQL = sSQL & "CodCobertura " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Denominacao " & fTpDado(10, 70, False, 0)
            sSQL = sSQL & "Carencia " & fTpDado(3, 0, False, 0)
            sSQL = sSQL & "LimiteReembolso " & fTpDado(10, 25, False, 0)
            sSQL = sSQL & "CONSTRAINT PK_COBERTURA "
            sSQL = sSQL & "PRIMARY KEY(CodCobertura)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Code 1 makes executa return to ExcluiServico once the table exists.
            asComando.Push(1)
            GoTo executa

        Else
            ' When the table already exists, no service row is written and the step ends with an
            ' empty result.
            GoTo proxima
        End If

ExcluiServico:
        ' Deleting first means the insert below leaves a single row for version '7770' and service
        ' 616, even when the step runs again.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 616"
        asComando.Push(2)
        GoTo executa

InsereServico:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",616"
        ' Today's date is formatted as dd/mm/yyyy, then passed with mClasseBD to
        ' CR_fFormatDataEdit to build the date value for the VALUES list.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        asComando.Push(3)
        GoTo executa

proxima:
        ' Sets 100 whatever number of commands ran.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack616 = ""

aborta:
        ' Reached both by falling through from proxima and through Resume aborta, so the progress
        ' window is ended on success and on abort alike.
        oProg.CR_Termina()

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")" & "-" & Err.Description
        sMsgErro = sMsgErro & vbCrLf & "Processo: " & sNomeProcesso
        sMsgErro = sMsgErro & vbCrLf & sSQL

        ' Yes resumes at the statement after the one that failed; when that was mHdlADO.Execute,
        ' executa goes on to pop its code, so the sequence continues past the failed command. No
        ' returns the message.
        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        fSvcPack616 = sMsgErro
        Resume aborta

        'atualiza cada comando
executa:
        ' The same SQL text is handed to AtualizaPostgres before the ADO connection executes it.
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            ' Only for mClasseBD 0. With L as the length of the CREATE keyword text, a statement
            ' that starts with it gives iNroPos 1, and Mid takes the characters between position
            ' 1+L and the first "(". For CST_COBERTURA that is " CST_COBERTURA ", which Trim
            ' reduces to the table name.
            iNroPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iNroPos Then
                iPosParentese = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iNroPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iNroPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' Counts executed commands.
        iFase = iFase + 1
        ' With vPerc = 100 / 3, each command adds a third, so the third executed command reports 100.
        iNroPos = oProg.CR_SetProgresso(sNomeProcesso, iFase * vPerc)
        VB6Methods.DoEvents6()

        ' An empty stack means executa was reached with no return code pushed; raising error 3
        ' sends control to TrataErro instead of leaving the Select with no match.
        If asComando.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case asComando.Pop()
            Case 1
                GoTo ExcluiServico
            Case 2
                GoTo InsereServico
            Case 3
                GoTo proxima
        End Select

    End Function


    ''' <summary>
    ''' Adds the bopDataInclusaoBenef and bhiDataInclusaoBenef date columns, each only when it is
    ''' missing, and then rewrites the service row for 617.
    ''' </summary>
    Public Function fSvcPack617() As String

        Dim sSQL As String
        Dim iPosParentese As Short
        Dim sNomeTabela As String = ""
        Dim iNroPos As Short
        Dim asComando As New Stack(Of Integer)
        Dim sNomeProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim iFase As Short
        Dim vPerc As Double
        Dim bFlag As Boolean
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        On Error GoTo TrataErro

        sSQL = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 617"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Each step is 25: "Verificação" shows 25, and two ALTERs plus the DELETE and the INSERT
        ' reach 100 on the fourth command.
        vPerc = 100 / 4

        'devido a problema com ativagloba
        iFase = 0
        ' With Option Strict Off, the progress call's return value is converted into bFlag, which
        ' is read again at the bFlag = True test before the service row is written.
        bFlag = oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack617 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Fills sInc, sAP and sFP, which complete the ALTER TABLE text below.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteColuna("BNF_OPCAO_PESSOA", "bopDataInclusaoBenef") Then

            sNomeProcesso = "Alterando BNF_OPCAO_PESSOA"

            sSQL = "ALTER TABLE BNF_OPCAO_PESSOA" & sInc & sAP
            sSQL = sSQL & "bopDataInclusaoBenef " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            ' Code 1 returns to IncluiuColuna1, which sets bFlag and then goes on to check the
            ' second column.
            asComando.Push(1)
            GoTo executa

        Else
            GoTo SeJaExisteColuna1
        End If

' Reached only from executa after a column was added; the Else branches jump past these labels and
' leave bFlag as it was.
IncluiuColuna1:
        bFlag = True

SeJaExisteColuna1:
        If Not fSeJaExisteColuna("BNF_HIST_INDIV", "bhiDataInclusaoBenef") Then

            sNomeProcesso = "Alterando BNF_HIST_INDIV"

            sSQL = "ALTER TABLE BNF_HIST_INDIV" & sInc & sAP
            sSQL = sSQL & "bhiDataInclusaoBenef " & fTpDado(8, 0, False, 4)
            sSQL = sSQL & sFP
            asComando.Push(2)
            GoTo executa

        Else
            GoTo SeJaExisteColuna2
        End If

IncluiuColuna2:
        bFlag = True

SeJaExisteColuna2:
        ' Example: if only the second column is missing, ALTER reports 25, DELETE 50 and INSERT
        ' 75, and proxima then sets 100.
        If bFlag = True Then

            sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 617"
            asComando.Push(3)
            GoTo executa

        Else
            GoTo proxima
        End If

InsereServico:
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & ",617"
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        ' Code 4 sends executa to proxima, ending the step after the insert.
        asComando.Push(4)
        GoTo executa

proxima:
        bFlag = oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack617 = ""

aborta:
        oProg.CR_Termina()

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")" & "-" & Err.Description
        sMsgErro = sMsgErro & vbCrLf & "Processo: " & sNomeProcesso
        sMsgErro = sMsgErro & vbCrLf & sSQL

        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        fSvcPack617 = sMsgErro
        Resume aborta

        'atualiza cada comando
executa:
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            iNroPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iNroPos Then
                iPosParentese = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iNroPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iNroPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iFase = iFase + 1
        iNroPos = oProg.CR_SetProgresso(sNomeProcesso, iFase * vPerc)
        VB6Methods.DoEvents6()

        If asComando.Count = 0 Then
            Err.Raise(3)
        End If

        ' The codes map to the label after each push: 1 and 2 mark a column as added, 3 goes on to
        ' the insert, and 4 finishes.
        Select Case asComando.Pop()
            Case 1
                GoTo IncluiuColuna1
            Case 2
                GoTo IncluiuColuna2
            Case 3
                GoTo InsereServico
            Case 4
                GoTo proxima
        End Select

    End Function


    ''' <summary>
    ''' Creates CPA_MIRA, keyed on CodPessoa and Data, when it does not exist; no service row is
    ''' written by this step.
    ''' </summary>
    Public Function fSvcPack618() As String

        Dim sSQL As String
        Dim iPosParentese As Short
        Dim sNomeTabela As String = ""
        Dim iNroPos As Short
        Dim asComando As New Stack(Of Integer)
        Dim sNomeProcesso As String = ""
        Dim sMsgErro As String = ""
        Dim iFase As Short
        Dim vPerc As Double
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        On Error GoTo TrataErro

        sSQL = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 618"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' With a single possible command, both "Verificação" and that command report 100.
        vPerc = 100

        'devido a problema com ativagloba
        iFase = 0
        oProg.CR_SetProgresso("Verificação", vPerc * 1)
        VB6Methods.DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sNomeProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack618 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If Not fSeJaExisteTabela("CPA_MIRA") Then

            sNomeProcesso = "Criando CPA_MIRA"

            sSQL = "CREATE " & mTableComplemento & " TABLE CPA_MIRA ("
            sSQL = sSQL & "CodPessoa " & fTpDado(4, 0, True, 0)
            sSQL = sSQL & "Data " & fTpDado(8, 0, True, 0)
            ' Both key columns are built with True as the third fTpDado argument, and the key
            ' constraint here is given no name.
            sSQL = sSQL & "Primary Key(CodPessoa,Data)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            asComando.Push(1)
            GoTo executa

        End If

proxima:
        ' Reached by falling out of the If when the table exists, or from executa after the
        ' CREATE; progress is not set again here.
        fSvcPack618 = ""

aborta:
        oProg.CR_Termina()

        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")" & "-" & Err.Description
        sMsgErro = sMsgErro & vbCrLf & "Processo: " & sNomeProcesso
        sMsgErro = sMsgErro & vbCrLf & sSQL

        If VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If

        fSvcPack618 = sMsgErro
        Resume aborta

        'atualiza cada comando
executa:
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        If mClasseBD = 0 Then
            iNroPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iNroPos Then
                iPosParentese = InStr(sSQL, "(")
                sNomeTabela = Trim(Mid(sSQL, iNroPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iNroPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        iFase = iFase + 1
        iNroPos = oProg.CR_SetProgresso(sNomeProcesso, iFase * vPerc)
        VB6Methods.DoEvents6()

        If asComando.Count = 0 Then
            Err.Raise(3)
        End If

        ' Code 1 is the only code this step pushes.
        Select Case asComando.Pop()
            Case 1
                GoTo proxima
        End Select

    End Function

End Module
