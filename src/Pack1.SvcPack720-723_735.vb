' Applies the schema changes for versions 720, 721, 722, 723 and 735. Each function creates tables
' or adds and alters columns only after a check finds them missing or present, and returns an
' empty string on success. Every function follows the same pattern. It sets up the oProg progress
' window and asks for Oracle tablespaces when they are not known. It then builds one statement,
' pushes a resume marker onto a local stack and jumps to Exec_sql, which runs the statement,
' advances progress, pops the marker and jumps back to the next step or to Final. Errors go to
' Erro_Atualizar, where the user chooses to skip the failed statement or stop with its error text.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Imports VB = Microsoft.VisualBasic
Partial Module Pack1

    ' Database classes (mClasseBD): 0 Access, 1 Oracle.
    Private Enum TBanco
        ''' <summary>
        ''' These values are compared with mClasseBD, so they must keep matching the numbers that
        ''' variable holds.
        ''' </summary>
        EAccess = 0
        EOracle = 1
    End Enum

    ' VB6 FormShowConstants.vbModal: Show(1) shows the form modally.
    Private Const vbModal As Short = 1

    ''' <summary>
    ''' Version 720 update. Creates NORREGUL when it is missing and widens tnrDenominacao of
    ''' TREINAM_NR to 100 characters when the column exists (as step 24 does). Returns "" on
    ''' success, the error text if the user stops after an error, or the tablespace message.
    ''' </summary>
    Public Function fSvcPack720() As String
        ' Any runtime error lands in Erro_Atualizar, including errors from the existence checks
        ' and from Execute. The user's answer there decides whether execution resumes after the
        ' failing statement.
        On Error GoTo Erro_Atualizar
        Dim sSQL As String = ""
        Dim iPos, iPos1 As Short
        Dim sTitulo As String = ""
        Dim sTabela As String = ""
        Dim sRet As String = ""
        Dim iCont As Short
        Dim dPecent As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Holds the step to return to after Exec_sql. Each statement pushes one marker just before
        ' jumping there, so the stack never holds more than one entry.
        Dim oPilha As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 720"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There are two possible statements, so each completed one adds 50. Verificação shows 50,
        ' the first statement shows 50 (iCont 1) and the second shows 100 (iCont 2). When NORREGUL
        ' already exists, only the ALTER runs, and the bar shows 50 until Final sets 100.
        dPecent = 100 / 2
        iCont = 0
        oProg.CR_SetProgresso("Verificação", (1 * dPecent))
        VB6Methods.DoEvents6()
        ' Only Oracle needs tablespace names, because the CREATE text appends them. When either
        ' name is empty, the modal form is shown; if gfTSStatus is then False, the window is
        ' closed and no statement is built.
        If mClasseBD = TBanco.EOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(vbModal)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                fSvcPack720 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        ' The ALTER statements are assembled from sAlt or sInc, then sAP, the column definition
        ' and sFP. All four are passed here, so this call must come before any statement is built.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        If fSeJaExisteTabela("NORREGUL") = False Then
            sTitulo = "Criando NORREGUL"
            ' The fTpDado results are joined with nothing added between them, so the separators in
            ' the column list come from what fTpDado returns. Only the key column passes True as
            ' the third argument.
            sSQL = "CREATE " & mTableComplemento & " TABLE NORREGUL ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(TpCampo.Caracter, 10, True)
            sSQL = sSQL & "cadDenominacao " & fTpDado(TpCampo.Caracter, 100)
            sSQL = sSQL & "cadReserva " & fTpDado(TpCampo.Caracter, 20)
            sSQL = sSQL & "Constraint PK_NORREGUL "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            ' On Oracle, the text after Primary Key(...) is USING INDEX TABLESPACE with gsTSINDEX,
            ' then the closing parenthesis, then TABLESPACE with gsTSDADOS. This places the key
            ' index and the table in separate tablespaces.
            If mClasseBD = TBanco.EOracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Marker 1 brings Exec_sql back to Trecho1, so the TREINAM_NR step still runs after
            ' the table is created.
            oPilha.Push(1)
        Else
' Reached in two ways: by falling into this Else when NORREGUL already exists, and by the jump
' after creating it. This step therefore runs in either case.
Trecho1:
            ' This uses sAlt rather than sInc because it changes an existing column. When the
            ' column is absent, nothing runs and control goes straight to Final.
            If fSeJaExisteColuna("TREINAM_NR", "tnrDenominacao") Then
                sTitulo = "Alterando TREINAM_NR"
                sSQL = "ALTER TABLE TREINAM_NR" & sAlt & sAP
                sSQL = sSQL & "tnrDenominacao " & fTpDado(TpCampo.Caracter, 100, False, 2)
                sSQL = sSQL & sFP
                oPilha.Push(2)
            Else
                GoTo Final
            End If
        End If
        GoTo Exec_sql

Final:
        ' Forces the bar to 100 even when fewer statements ran than dPecent assumed.
        oProg.CR_SetProgresso("Setando Versão", (100))
        fSvcPack720 = ""
Sair:
        oProg.CR_Termina()
        Exit Function

Erro_Atualizar:
        ' The message combines the error number, the description, the step title and the statement
        ' text, so sTitulo and sSQL are set before each step can fail.
        sRet = "(" & VB.Err.Number & ")-" & VB.Err.Description & vbNewLine & "Processo: " & sTitulo & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sRet & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the statement after the one that failed. After a failed
            ' Execute, this still updates progress and pops the marker, so the remaining steps go
            ' on.
            Resume Next
        End If
        ' On No, the error text becomes the return value, and Resume Sair closes the progress
        ' window.
        fSvcPack720 = sRet
        Resume Sair

Exec_sql:
        ' Each statement is passed to AtualizaPostgres before it runs on the mHdlADO connection.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' On Access, newly created tables are passed to sSetPermiteStrNula. ALTER statements lack
        ' the CREATE prefix, so iPos is 0 and they are skipped.
        If mClasseBD = TBanco.EAccess Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPos1 = InStr(sSQL, "(")
                ' The table name is the text between the end of the CREATE prefix and the first
                ' "(". If the prefix starts at iPos 1 with length L, then for " NORREGUL (" the
                ' "(" is at L+11. Mid starts at L+1 and takes 10 characters, " NORREGUL ", which
                ' Trim reduces to NORREGUL.
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont += 1
        iPos = oProg.CR_SetProgresso(sTitulo, (iCont * dPecent))
        VB6Methods.DoEvents6()
        ' An empty stack means Exec_sql was entered without a pushed step. Raising error 3 sends
        ' that case to Erro_Atualizar.
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Returns to the next step: marker 1 goes to Trecho1 and marker 2 goes to Final.
        Select Case oPilha.Pop()
            Case 1
                GoTo Trecho1
            Case 2
                GoTo Final
        End Select

    End Function

    Public Function fSvcPack721() As String
        On Error GoTo Erro_Atualizar
        Dim sSQL As String = ""
        Dim iPos, iPos1 As Short
        Dim sTitulo As String = ""
        Dim sTabela As String = ""
        Dim sRet As String = ""
        Dim iCont As Short
        Dim dPecent As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim oPilha As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 721"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There is a single possible statement, so completing it alone takes the bar to 100.
        dPecent = 100
        iCont = 0
        oProg.CR_SetProgresso("Verificação", (1 * dPecent))
        VB6Methods.DoEvents6()
        If mClasseBD = TBanco.EOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(vbModal)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                fSvcPack721 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Both address columns are added in one ALTER built from sInc, and only when
        ' hltEndCobranca is missing. hltEndCobranca1 is not checked on its own.
        If fSeJaExisteColuna("HIST_LOTACAO", "hltEndCobranca") = False Then
            sTitulo = "Alterando HIST_LOTACAO"
            sSQL = "ALTER TABLE HIST_LOTACAO" & sInc & sAP
            sSQL = sSQL & "hltEndCobranca " & fTpDado(TpCampo.Caracter, 250, False, 3)
            sSQL = sSQL & "hltEndCobranca1 " & fTpDado(TpCampo.Caracter, 250, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(1)
            GoTo Exec_sql
        Else
' Trecho1 is empty. After the ALTER, marker 1 jumps here and control falls out of the If into
' Final, which is also the path taken when the column already exists.
Trecho1:
        End If

Final:
        oProg.CR_SetProgresso("Setando Versão", (100))
        fSvcPack721 = ""
Sair:
        oProg.CR_Termina()
        Exit Function

Erro_Atualizar:
        sRet = "(" & VB.Err.Number & ")-" & VB.Err.Description & vbNewLine & "Processo: " & sTitulo & vbNewLine & sSQL
        ' Same handling as in fSvcPack720: Yes resumes after the failing statement, and No returns
        ' the text.
        If VB6Methods.MsgBox6(sRet & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack721 = sRet
        Resume Sair

Exec_sql:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' The only statement here is an ALTER, so iPos stays 0 and no table name is extracted.
        If mClasseBD = TBanco.EAccess Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPos1 = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont += 1
        iPos = oProg.CR_SetProgresso(sTitulo, (iCont * dPecent))
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' After the single ALTER, marker 1 is popped and control returns to Trecho1.
        Select Case oPilha.Pop()
            Case 1
                GoTo Trecho1
        End Select

    End Function

    Public Function fSvcPack722() As String
        On Error GoTo Erro_Atualizar
        Dim sSQL As String = ""
        Dim iPos, iPos1 As Short
        Dim sTitulo As String = ""
        Dim sTabela As String = ""
        Dim sRet As String = ""
        Dim iCont As Short
        Dim dPecent As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim oPilha As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 722"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' One step: Verificação already shows 100, the ALTER shows 100 again and Final repeats it.
        dPecent = 100
        iCont = 0
        oProg.CR_SetProgresso("Verificação", (1 * dPecent))
        VB6Methods.DoEvents6()
        If mClasseBD = TBanco.EOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(vbModal)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                fSvcPack722 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' DtValidada is added as TpCampo.Inteiro through sInc, only when it is missing. When it is
        ' present, the Else falls through Trecho1 to Final without running anything.
        If fSeJaExisteColuna("CRL_FORMACAO_ESCOLAR", "DtValidada") = False Then
            sTitulo = "Alterando CRL_FORMACAO_ESCOLAR"
            sSQL = "ALTER TABLE CRL_FORMACAO_ESCOLAR" & sInc & sAP
            sSQL = sSQL & "DtValidada " & fTpDado(TpCampo.Inteiro, 0, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(1)
            GoTo Exec_sql
        Else
Trecho1:
        End If

Final:
        oProg.CR_SetProgresso("Setando Versão", (100))
        fSvcPack722 = ""
Sair:
        oProg.CR_Termina()
        Exit Function

Erro_Atualizar:
        sRet = "(" & VB.Err.Number & ")-" & VB.Err.Description & vbNewLine & "Processo: " & sTitulo & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sRet & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack722 = sRet
        Resume Sair

Exec_sql:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' As in fSvcPack721, only an ALTER reaches this point, so sSetPermiteStrNula is not
        ' called.
        If mClasseBD = TBanco.EAccess Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPos1 = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont += 1
        iPos = oProg.CR_SetProgresso(sTitulo, (iCont * dPecent))
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Marker 1 returns to the empty Trecho1, after which Final runs.
        Select Case oPilha.Pop()
            Case 1
                GoTo Trecho1
        End Select

    End Function

    Public Function fSvcPack723() As String
        On Error GoTo Erro_Atualizar
        Dim sSQL As String = ""
        Dim iPos, iPos1 As Short
        Dim sTitulo As String = ""
        Dim sTabela As String = ""
        Dim sRet As String = ""
        Dim iCont As Short
        Dim dPecent As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim oPilha As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 723"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There are two CREATE steps worth 50 each. If only one table is missing, the bar stops at
        ' 50 until Final sets 100.
        dPecent = 100 / 2
        iCont = 0
        oProg.CR_SetProgresso("Verificação", (1 * dPecent))
        VB6Methods.DoEvents6()
        If mClasseBD = TBanco.EOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(vbModal)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                fSvcPack723 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The two tables are checked separately. PESSOA_BIO_DIGITAL is checked at Trecho1 whether
        ' or not PESSOA_BIOMETRIA was just created.
        If fSeJaExisteTabela("PESSOA_BIOMETRIA") = False Then
            sTitulo = "Criando PESSOA_BIOMETRIA"
            sSQL = "CREATE " & mTableComplemento & " TABLE PESSOA_BIOMETRIA ("
            sSQL = sSQL & "pbiCodPessoa " & fTpDado(TpCampo.Inteiro_Longo, 0, True)
            sSQL = sSQL & "pbiSec " & fTpDado(TpCampo.Inteiro, 0, True)
            sSQL = sSQL & "pbiTemplate " & fTpDado(TpCampo.Imagem, 0, True)
            sSQL = sSQL & "Constraint PKPBI "
            ' The composite key allows several rows with the same pbiCodPessoa, told apart by
            ' pbiSec.
            sSQL = sSQL & "Primary Key(pbiCodPessoa, pbiSec)"
            If mClasseBD = TBanco.EOracle Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            oPilha.Push(1)
        Else
' Reached by falling into the Else when PESSOA_BIOMETRIA exists, or through marker 1 after it is
' created.
Trecho1:
            If fSeJaExisteTabela("PESSOA_BIO_DIGITAL") = False Then
                sTitulo = "Criando PESSOA_BIO_DIGITAL"
                sSQL = "CREATE " & mTableComplemento & " TABLE PESSOA_BIO_DIGITAL ("
                sSQL = sSQL & "pbdCodPessoa " & fTpDado(TpCampo.Inteiro_Longo, 0, True)
                sSQL = sSQL & "pbdSec " & fTpDado(TpCampo.Inteiro, 0, True)
                sSQL = sSQL & "pbdTemplate " & fTpDado(TpCampo.Imagem, 0, True)
                ' The table uses the same layout with pbd columns but its own constraint name,
                ' because the two primary key constraints cannot share a name.
                sSQL = sSQL & "Constraint PKPBD "
                sSQL = sSQL & "Primary Key(pbdCodPessoa, pbdSec)"
                If mClasseBD = TBanco.EOracle Then
                    sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX & ") TABLESPACE " & gsTSDADOS
                Else
                    sSQL = sSQL & ")"
                End If
                oPilha.Push(2)
            Else
                ' Both tables already exist, so nothing runs and the update ends at Final.
                GoTo Final
            End If
        End If
        GoTo Exec_sql

Final:
        oProg.CR_SetProgresso("Setando Versão", (100))
        fSvcPack723 = ""
Sair:
        oProg.CR_Termina()
        Exit Function

Erro_Atualizar:
        sRet = "(" & VB.Err.Number & ")-" & VB.Err.Description & vbNewLine & "Processo: " & sTitulo & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sRet & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack723 = sRet
        Resume Sair

Exec_sql:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' Both statements in this function are CREATE TABLE, so on Access each new table's name is
        ' extracted and passed to sSetPermiteStrNula.
        If mClasseBD = TBanco.EAccess Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPos1 = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont += 1
        iPos = oProg.CR_SetProgresso(sTitulo, (iCont * dPecent))
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Marker 1 goes back to check the second table, and marker 2 finishes after it is created.
        Select Case oPilha.Pop()
            Case 1
                GoTo Trecho1
            Case 2
                GoTo Final
        End Select

    End Function

    Public Function fSvcPack735() As String
        On Error GoTo Erro_Atualizar
        Dim sSQL As String = ""
        Dim iPos, iPos1 As Short
        Dim sTitulo As String = ""
        Dim sTabela As String = ""
        Dim sRet As String = ""
        Dim iCont As Short
        Dim dPecent As Double

        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Dim oPilha As New Stack(Of Integer)

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 735"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There are up to two ALTERs worth 50 each, and here Final does not raise the bar to 100.
        dPecent = 100 / 2
        iCont = 0
        oProg.CR_SetProgresso("Verificação", (1 * dPecent))
        VB6Methods.DoEvents6()
        If mClasseBD = TBanco.EOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sTitulo = "Solicitação Tablespaces"
            SPTablespace.Show(vbModal)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                fSvcPack735 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The call with * as the column name controls the whole update. When it returns False, the
        ' function goes straight to Final without changing anything.
        If fSeJaExisteColuna("PROGRAMACAO_LIC_PREMIO", "*") Then

            ' HIST_LIC_PREMIO_GOZO is altered only after plpDataPagamento has just been added.
            ' When plpDataPagamento already exists, the function ends without touching
            ' HIST_LIC_PREMIO_GOZO.
            If fSeJaExisteColuna("PROGRAMACAO_LIC_PREMIO", "plpDataPagamento") = False Then

                sTitulo = "Alterando PROGRAMACAO_LIC_PREMIO"
                sSQL = "ALTER TABLE PROGRAMACAO_LIC_PREMIO" & sInc & sAP
                sSQL = sSQL & "plpDataPagamento " & fTpDado(TpCampo.Data, 0, False, 4)
                sSQL = sSQL & sFP
                oPilha.Push(1)
                GoTo Exec_sql

            Else

                GoTo Final

            End If

' Reached only through marker 1, since both branches of the inner If jump away. hlgDataPagamento
' is added without checking for it first, so any error from this ALTER goes to Erro_Atualizar.
Trecho1:

            sTitulo = "Alterando HIST_LIC_PREMIO_GOZO"
            sSQL = "ALTER TABLE HIST_LIC_PREMIO_GOZO" & sInc & sAP
            sSQL = sSQL & "hlgDataPagamento " & fTpDado(TpCampo.Data, 0, False, 4)
            sSQL = sSQL & sFP
            oPilha.Push(2)

        Else

            GoTo Final

        End If
        GoTo Exec_sql

' Unlike the other versions, this Final returns the empty string without calling CR_SetProgresso.
Final:
        fSvcPack735 = ""
Sair:
        oProg.CR_Termina()
        Exit Function

Erro_Atualizar:
        sRet = "(" & VB.Err.Number & ")-" & VB.Err.Description & vbNewLine & "Processo: " & sTitulo & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sRet & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack735 = sRet
        Resume Sair

Exec_sql:
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)
        ' Only ALTER statements run here, so the CREATE prefix is never found and no table name is
        ' extracted.
        If mClasseBD = TBanco.EAccess Then
            iPos = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPos1 = InStr(sSQL, "(")
                sTabela = Trim(Mid(sSQL, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPos1 - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTabela)
            End If
        End If
        iCont += 1
        iPos = oProg.CR_SetProgresso(sTitulo, (iCont * dPecent))
        VB6Methods.DoEvents6()
        If oPilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Marker 1 leads to the HIST_LIC_PREMIO_GOZO step, and marker 2 ends at Final.
        Select Case oPilha.Pop()
            Case 1
                GoTo Trecho1
            Case 2
                GoTo Final
        End Select

    End Function


End Module
