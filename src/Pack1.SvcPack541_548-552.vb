' Applies six numbered schema updates, each in its own function that creates one table or adds
' columns only when they are missing. Every function follows the same path: it configures the
' oProg progress window, asks for Oracle tablespaces when they are blank, and builds a single DDL
' command. It then pushes a resume code onto its cNiveis stack and jumps to Continue_1, which
' executes the command on mHdlADO, sets Access permissions for CREATE TABLE, updates progress and
' pops the code to reach Finaliza. Errors go to fErro, where the user either continues or aborts
' with the error text as the result. The functions share only module-level state such as
' mClasseBD, mHdlADO, mTableComplemento, oProg and the gsTS tablespace globals.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Partial Module Pack1

    ''' <summary>
    ''' Creates CES_QL_LOTAC_ENCARGO if it is absent, returning "" on success or when the table
    ''' already exists, the tablespace message if the dialog is cancelled, or the formatted error
    ''' text if the user declines to continue.
    ''' </summary>
    Public Function fSvcPack541() As Object

        'Data .............: 21/09/2007
        'Objetivo .........: Criação da Tabela Lotação X Encargo

        Dim cNiveis As New Stack(Of Integer)
        On Error GoTo fErro

        Dim sSQLCmd As String = ""
        Dim iPos As Short
        Dim iPosParentese As Short

        Dim sTableName As String = ""
        Dim sProcesso As String = ""
        Dim sSQLErr As String = ""

        Dim vDoubleInc As Double
        Dim iInc As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Const mError As Integer = 3

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 541"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' Each executed step advances progress by vDoubleInc, computed as iInc * 100, so with this
        ' single step the bar reads 100 at "Verificação", 100 after the CREATE and 100 again at
        ' Finaliza.
        vDoubleInc = 100
        iInc = 0
        Call oProg.CR_SetProgresso("Verificação", vDoubleInc * 1)

        DoEvents6()

        ' Oracle only: if either tablespace name is still blank, the modal SPTablespace dialog is
        ' shown. When gfTSStatus comes back False, the progress window is closed here because this
        ' early exit bypasses Termina.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                Call oProg.CR_Termina()
                fSvcPack541 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        ' Must run before any command that concatenates sAlt, sInc, sAP or sFP, since all four
        ' start as empty strings; the CREATE below uses none of them.
        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Because the command is only built when the table is missing, a rerun skips straight to
        ' Finaliza and returns "".
        If Not fSeJaExisteTabela("CES_QL_LOTAC_ENCARGO") Then
            sProcesso = "Criando CES_QL_LOTAC_ENCARGO"
            sSQLCmd = "CREATE " & mTableComplemento & " TABLE CES_QL_LOTAC_ENCARGO ("
            sSQLCmd = sSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQLCmd = sSQLCmd & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQLCmd = sSQLCmd & "CodEncargo " & fTpDado(10, 8, True, 0)
            sSQLCmd = sSQLCmd & "PercEncargo " & fTpDado(7, 0, False, 0)
            sSQLCmd = sSQLCmd & "VlrEncargo1 " & fTpDado(7, 0, False, 0)
            sSQLCmd = sSQLCmd & "VlrEncargo2 " & fTpDado(7, 0, False, 0)
            sSQLCmd = sSQLCmd & "VlrEncargo3 " & fTpDado(7, 0, False, 0)
            ' The constraint text follows the last column definition directly, so any separator
            ' must come from fTpDado. The composite key makes the database reject a second row
            ' with the same company, lotação and encargo codes.
            sSQLCmd = sSQLCmd & "Constraint PK_QLPLOTENCARGO "
            sSQLCmd = sSQLCmd & "Primary Key(CodEmpresa, CodLotacao, CodEncargo) "
            ' With mClasseBD = 1, the primary-key index goes to gsTSINDEX and the table to
            ' gsTSDADOS, the values the dialog above guaranteed were non-blank. Other databases
            ' just close the column list.
            If mClasseBD = 1 Then 'ORACLE
                sSQLCmd = sSQLCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLCmd = sSQLCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLCmd = sSQLCmd & ")"
            End If
            ' Continue_1 pops this 1, and the Select at its end maps it to Finaliza; a second step
            ' would need its own pushed number and a matching Case.
            cNiveis.Push(1)
            GoTo Continue_1
        End If

Finaliza:
        ' Reached after the step runs or by falling through when the table already exists; the
        ' function result is "" in both cases.
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack541 = ""

Termina:
        Call oProg.CR_Termina()
        Exit Function

fErro:
        ' The message combines the error number and description, the current sProcesso label and
        ' the full SQL text, so the user sees exactly which command failed.
        sSQLErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                  "Processo: " & sProcesso & vbCrLf & _
                  sSQLCmd
        ' Yes resumes at the statement after the failing one. After a failed Execute, that is the
        ' Access permission step, and the function later returns "" as if the step had
        ' succeeded.
        If MsgBox6(sSQLErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        ' Choosing No returns the message instead of "", and Resume Termina still closes the
        ' progress window before exiting.
        fSvcPack541 = sSQLErr : Resume Termina

Continue_1:
        ' This block is shared by every step: adapt the command, execute it, then for Access
        ' set permissions on newly created tables.
        Call AtualizaPostgres(sSQLCmd)
        ' Runs on the shared ADO connection; an exception here jumps to fErro with sSQLCmd still
        ' holding the failing text.
        mHdlADO.Execute(sSQLCmd)
        If mClasseBD = 0 Then
            'ACERTAR PERMISSÕES DO ACCESS
            iPos = InStr(sSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPosParentese = InStr(sSQLCmd, "(")
                sTableName = Trim(Mid(sSQLCmd, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        ' iInc becomes 1 here, so the step reports 1 * 100 = 100 under its sProcesso label; the
        ' value CR_SetProgresso returns overwrites iPos.
        iInc = iInc + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iInc * vDoubleInc)
        DoEvents6()

        ' An empty stack means Continue_1 was reached without a queued step. Raising error 3 sends
        ' control to fErro instead of letting Pop fail on an empty Stack.
        If cNiveis.Count = 0 Then
            Err.Raise(mError)
        End If

        ' A popped value with no matching Case falls out of the Select to End Function, leaving
        ' the result unset.
        Select Case cNiveis.Pop()
            Case 1
                GoTo Finaliza
        End Select

    End Function
    ''' <summary>
    ''' Creates CES_QL_FILIAL_ENCARGO when it is absent, using the same flow and result strings as
    ''' fSvcPack541; only the table, the second key column NroFilial and the constraint name differ.
    ''' </summary>
    Public Function fSvcPack548() As Object

        'Data .............: 06/06/2011
        'Objetivo .........: Inclusão da tabela CES_QL_FILIAL_ENCARGO

        Dim cNiveis As New Stack(Of Integer)
        On Error GoTo fErro

        Dim sSQLCmd As String = ""
        Dim iPos As Short
        Dim iPosParentese As Short

        Dim sTableName As String = ""
        Dim sProcesso As String = ""
        Dim sSQLErr As String = ""

        Dim vDoubleInc As Double
        Dim iInc As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Const mError As Integer = 3

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 548"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        vDoubleInc = 100
        iInc = 0
        Call oProg.CR_SetProgresso("Verificação", vDoubleInc * 1)

        DoEvents6()

        ' The prompt happens before the existence check, so an Oracle install with blank
        ' tablespaces is asked for them even when the table already exists.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                Call oProg.CR_Termina()
                fSvcPack548 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' If the table exists, nothing is executed and the function drops through to Finaliza with
        ' "".
        If Not fSeJaExisteTabela("CES_QL_FILIAL_ENCARGO") Then
            sProcesso = "Criando CES_QL_FILIAL_ENCARGO"
            sSQLCmd = "CREATE " & mTableComplemento & " TABLE CES_QL_FILIAL_ENCARGO ("
            sSQLCmd = sSQLCmd & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQLCmd = sSQLCmd & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQLCmd = sSQLCmd & "CodEncargo " & fTpDado(10, 8, True, 0)
            sSQLCmd = sSQLCmd & "PercEncargo " & fTpDado(7, 0, False, 0)
            sSQLCmd = sSQLCmd & "VlrEncargo1 " & fTpDado(7, 0, False, 0)
            sSQLCmd = sSQLCmd & "VlrEncargo2 " & fTpDado(7, 0, False, 0)
            sSQLCmd = sSQLCmd & "VlrEncargo3 " & fTpDado(7, 0, False, 0)
            ' The key is CodEmpresa, NroFilial and CodEncargo, so each company and branch can hold
            ' a given encargo only once.
            sSQLCmd = sSQLCmd & "Constraint PK_QLPFILENCARGO "
            sSQLCmd = sSQLCmd & "Primary Key(CodEmpresa, NroFilial, CodEncargo) "
            If mClasseBD = 1 Then 'ORACLE
                sSQLCmd = sSQLCmd & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQLCmd = sSQLCmd & ") TABLESPACE " & gsTSDADOS
            Else
                sSQLCmd = sSQLCmd & ")"
            End If
            ' Queues label 1 so the shared block returns to Finaliza after executing the CREATE.
            cNiveis.Push(1)
            GoTo Continue_1
        End If

Finaliza:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack548 = ""

Termina:
        Call oProg.CR_Termina()
        Exit Function

fErro:
        sSQLErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                  "Processo: " & sProcesso & vbCrLf & _
                  sSQLCmd
        ' On Yes, execution continues after the failing statement inside Continue_1, so progress
        ' and the pop still run; on No, the error text becomes the result.
        If MsgBox6(sSQLErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack548 = sSQLErr : Resume Termina

Continue_1:
        Call AtualizaPostgres(sSQLCmd)
        mHdlADO.Execute(sSQLCmd)
        If mClasseBD = 0 Then
            'ACERTAR PERMISSÕES DO ACCESS
            iPos = InStr(sSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPosParentese = InStr(sSQLCmd, "(")
                sTableName = Trim(Mid(sSQLCmd, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        iInc = iInc + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iInc * vDoubleInc)
        DoEvents6()

        If cNiveis.Count = 0 Then
            Err.Raise(mError)
        End If

        ' With only one push in this function, the pop yields 1 and the jump always lands on
        ' Finaliza.
        Select Case cNiveis.Pop()
            Case 1
                GoTo Finaliza
        End Select

    End Function
    ''' <summary>
    ''' Adds six observation columns to RGL_HORARIO when they are missing. The result is "" when the
    ''' columns are added or already present, and it is a message string in the abort and cancel
    ''' cases.
    ''' </summary>
    Public Function fSvcPack549() As Object

        'Data .............: 20/12/2011
        'Objetivo .........: PTI -56851 Campos de Observação Dimob - DarfREP

        Dim cNiveis As New Stack(Of Integer)
        On Error GoTo fErro

        Dim sSQLCmd As String = ""
        Dim iPos As Short
        Dim iPosParentese As Short

        Dim sTableName As String = ""
        Dim sProcesso As String = ""
        Dim sSQLErr As String = ""

        Dim vDoubleInc As Double
        Dim iInc As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Const mError As Integer = 3

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 549"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        vDoubleInc = 100
        iInc = 0
        Call oProg.CR_SetProgresso("Verificação", vDoubleInc * 1)

        DoEvents6()

        ' The ALTER built below does not reference gsTSDADOS or gsTSINDEX, but a blank tablespace
        ' on Oracle still triggers the dialog, and cancelling it aborts the update.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                Call oProg.CR_Termina()
                fSvcPack549 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only Observacao1 is checked, so all six columns are treated as one unit: they are added
        ' together or skipped together.
        If Not fSeJaExisteColuna("RGL_HORARIO", "Observacao1") Then
            sProcesso = "Alterando RGL_HORARIO"
            ' ALTER TABLE is followed by sInc and sAP from InicializaVariaveis, then the column
            ' list, then sFP, so the call at the top must already have filled those strings.
            sSQLCmd = "ALTER TABLE RGL_HORARIO" & sInc & sAP
            sSQLCmd = sSQLCmd & "Observacao1 " & fTpDado(10, 250, False, 3)
            sSQLCmd = sSQLCmd & "Observacao2 " & fTpDado(10, 250, False, 3)
            sSQLCmd = sSQLCmd & "Observacao3 " & fTpDado(10, 250, False, 3)
            sSQLCmd = sSQLCmd & "Observacao4 " & fTpDado(10, 250, False, 3)
            sSQLCmd = sSQLCmd & "Observacao5 " & fTpDado(10, 250, False, 3)
            ' The last column differs from the other five only in fTpDado's fourth argument, 4
            ' instead of 3.
            sSQLCmd = sSQLCmd & "Observacao6 " & fTpDado(10, 250, False, 4)
            sSQLCmd = sSQLCmd & sFP
            cNiveis.Push(1)
            GoTo Continue_1
        End If

Finaliza:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack549 = ""

Termina:
        Call oProg.CR_Termina()
        Exit Function

fErro:
        sSQLErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                  "Processo: " & sProcesso & vbCrLf & _
                  sSQLCmd
        If MsgBox6(sSQLErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack549 = sSQLErr : Resume Termina

Continue_1:
        Call AtualizaPostgres(sSQLCmd)
        mHdlADO.Execute(sSQLCmd)
        If mClasseBD = 0 Then
            'ACERTAR PERMISSÕES DO ACCESS
            iPos = InStr(sSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPosParentese = InStr(sSQLCmd, "(")
                sTableName = Trim(Mid(sSQLCmd, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        iInc = iInc + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iInc * vDoubleInc)
        DoEvents6()

        If cNiveis.Count = 0 Then
            Err.Raise(mError)
        End If

        ' The single pushed value 1 sends control to Finaliza, which reports 100 and returns "".
        Select Case cNiveis.Pop()
            Case 1
                GoTo Finaliza
        End Select

    End Function
    ''' <summary>
    ''' Adds the Desconsidera column to CPA_AFD_TR3 when it is missing. Unlike the earlier functions
    ''' it is typed As String, but it returns the same three kinds of result.
    ''' </summary>
    Public Function fSvcPack550() As String

        'Data .............: 20/12/2011
        'Objetivo .........: PTI-56596 arquivo AFD da portaria 1510.

        Dim cNiveis As New Stack(Of Integer)
        On Error GoTo fErro

        Dim sSQLCmd As String = ""
        Dim iPos As Short
        Dim iPosParentese As Short

        Dim sTableName As String = ""
        Dim sProcesso As String = ""
        Dim sSQLErr As String = ""

        Dim vDoubleInc As Double
        Dim iInc As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Const mError As Integer = 3

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 550"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        vDoubleInc = 100
        iInc = 0
        Call oProg.CR_SetProgresso("Verificação", vDoubleInc * 1)

        DoEvents6()

        ' Runs on Oracle even though this step uses no tablespace; if the dialog is cancelled, the
        ' function returns before any command is built.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                Call oProg.CR_Termina()
                fSvcPack550 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' With the column already present, control falls through to Finaliza and nothing is sent
        ' to the database.
        If Not fSeJaExisteColuna("CPA_AFD_TR3", "Desconsidera") Then
            sProcesso = "Alterando CPA_AFD_TR3"
            ' The command is a single-column ALTER wrapped in sInc, sAP and sFP, the same shape as
            ' the RGL_HORARIO change but with one definition.
            sSQLCmd = "ALTER TABLE CPA_AFD_TR3" & sInc & sAP
            sSQLCmd = sSQLCmd & "Desconsidera " & fTpDado(3, 0, False, 2)
            sSQLCmd = sSQLCmd & sFP
            cNiveis.Push(1)
            GoTo Continue_1
        End If

Finaliza:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack550 = ""

Termina:
        Call oProg.CR_Termina()
        Exit Function

fErro:
        sSQLErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                  "Processo: " & sProcesso & vbCrLf & _
                  sSQLCmd
        If MsgBox6(sSQLErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack550 = sSQLErr : Resume Termina

Continue_1:
        Call AtualizaPostgres(sSQLCmd)
        mHdlADO.Execute(sSQLCmd)
        If mClasseBD = 0 Then
            'ACERTAR PERMISSÕES DO ACCESS
            iPos = InStr(sSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPosParentese = InStr(sSQLCmd, "(")
                sTableName = Trim(Mid(sSQLCmd, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        iInc = iInc + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iInc * vDoubleInc)
        DoEvents6()

        ' Only reachable with an empty stack if control arrives at Continue_1 without the push
        ' above. The raised error then gets the same Yes/No prompt as a failed command.
        If cNiveis.Count = 0 Then
            Err.Raise(mError)
        End If

        Select Case cNiveis.Pop()
            Case 1
                GoTo Finaliza
        End Select

    End Function
    ''' <summary>
    ''' Adds the CarregadoREP column to CPA_PESSOA when it is absent, following the same single-step
    ''' ALTER flow as fSvcPack550.
    ''' </summary>
    Public Function fSvcPack551() As String

        'Data .............: 14/02/2012
        'Objetivo .........: PTI-56596 arquivo AFD da portaria 1510 - CarregadoREP.

        Dim cNiveis As New Stack(Of Integer)
        On Error GoTo fErro

        Dim sSQLCmd As String = ""
        Dim iPos As Short
        Dim iPosParentese As Short

        Dim sTableName As String = ""
        Dim sProcesso As String = ""
        Dim sSQLErr As String = ""

        Dim vDoubleInc As Double
        Dim iInc As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Const mError As Integer = 3

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 551"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        vDoubleInc = 100
        iInc = 0
        Call oProg.CR_SetProgresso("Verificação", vDoubleInc * 1)

        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                Call oProg.CR_Termina()
                fSvcPack551 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' The existence check is the only guard against a duplicate-column error on a rerun; when
        ' it finds the column, the function returns "".
        If Not fSeJaExisteColuna("CPA_PESSOA", "CarregadoREP") Then
            sProcesso = "Alterando CPA_PESSOA"
            ' Uses the same fTpDado arguments as Desconsidera in fSvcPack550, so both new columns
            ' get the same type definition.
            sSQLCmd = "ALTER TABLE CPA_PESSOA" & sInc & sAP
            sSQLCmd = sSQLCmd & "CarregadoREP " & fTpDado(3, 0, False, 2)
            sSQLCmd = sSQLCmd & sFP
            cNiveis.Push(1)
            GoTo Continue_1
        End If

Finaliza:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack551 = ""

Termina:
        Call oProg.CR_Termina()
        Exit Function

fErro:
        sSQLErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                  "Processo: " & sProcesso & vbCrLf & _
                  sSQLCmd
        ' A Yes after a failed ALTER lets the function continue to Finaliza and return "", even
        ' though the column was not added.
        If MsgBox6(sSQLErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack551 = sSQLErr : Resume Termina

Continue_1:
        Call AtualizaPostgres(sSQLCmd)
        mHdlADO.Execute(sSQLCmd)
        If mClasseBD = 0 Then
            'ACERTAR PERMISSÕES DO ACCESS
            iPos = InStr(sSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPosParentese = InStr(sSQLCmd, "(")
                sTableName = Trim(Mid(sSQLCmd, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        iInc = iInc + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iInc * vDoubleInc)
        DoEvents6()

        ' A stack that is non-empty on arrival holds exactly the 1 pushed above, so this guard
        ' passes on the normal path.
        If cNiveis.Count = 0 Then
            Err.Raise(mError)
        End If

        Select Case cNiveis.Pop()
            Case 1
                GoTo Finaliza
        End Select

    End Function
    ''' <summary>
    ''' Adds expDataVecto to EXAME_MEDICO_PESSOA when it is absent, using the same guarded,
    ''' single-step ALTER flow as the two functions before it.
    ''' </summary>
    Public Function fSvcPack552() As String

        'Data .............: 02/03/2012
        'Objetivo .........: PTI 61586 Adicionar campo expDataVecto na EXAME_MEDICO_PESSOA do DIP

        Dim cNiveis As New Stack(Of Integer)
        On Error GoTo fErro

        Dim sSQLCmd As String = ""
        Dim iPos As Short
        Dim iPosParentese As Short

        Dim sTableName As String = ""
        Dim sProcesso As String = ""
        Dim sSQLErr As String = ""

        Dim vDoubleInc As Double
        Dim iInc As Short

        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        Const mError As Integer = 3

        oProg.CR_iAtivaGlobal = False
        oProg.CR_iPermiteInterromper = False
        oProg.CR_iTituloJanela = "Atualização 552"
        oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        vDoubleInc = 100
        iInc = 0
        Call oProg.CR_SetProgresso("Verificação", vDoubleInc * 1)

        DoEvents6()

        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                Call oProg.CR_Termina()
                fSvcPack552 = "Tablespaces não informadas!" : Exit Function
            End If
        End If

        Call InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Checking the exact column name keeps a rerun from issuing the ALTER a second time.
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expDataVecto") Then
            sProcesso = "Alterando EXAME_MEDICO_PESSOA"
            sSQLCmd = "ALTER TABLE EXAME_MEDICO_PESSOA" & sInc & sAP
            ' fTpDado is called with 8 as its first argument here, unlike the 3 used for the
            ' preceding single-column additions.
            sSQLCmd = sSQLCmd & "expDataVecto " & fTpDado(8, 0, False, 2)
            sSQLCmd = sSQLCmd & sFP
            cNiveis.Push(1)
            GoTo Continue_1
        End If

Finaliza:
        Call oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack552 = ""

Termina:
        Call oProg.CR_Termina()
        Exit Function

fErro:
        sSQLErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf & _
                  "Processo: " & sProcesso & vbCrLf & _
                  sSQLCmd
        ' The prompt text includes the error number, description, the "Alterando
        ' EXAME_MEDICO_PESSOA" label and the ALTER statement.
        If MsgBox6(sSQLErr & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack552 = sSQLErr : Resume Termina

Continue_1:
        Call AtualizaPostgres(sSQLCmd)
        mHdlADO.Execute(sSQLCmd)
        If mClasseBD = 0 Then
            'ACERTAR PERMISSÕES DO ACCESS
            iPos = InStr(sSQLCmd, "CREATE " & mTableComplemento & " TABLE")
            If iPos <> 0 Then
                iPosParentese = InStr(sSQLCmd, "(")
                sTableName = Trim(Mid(sSQLCmd, iPos + Len("CREATE " & mTableComplemento & " TABLE"), iPosParentese - iPos - Len("CREATE " & mTableComplemento & " TABLE")))
                Call sSetPermiteStrNula(sTableName)
            End If
        End If

        iInc = iInc + 1
        iPos = oProg.CR_SetProgresso(sProcesso, iInc * vDoubleInc)
        DoEvents6()

        If cNiveis.Count = 0 Then
            Err.Raise(mError)
        End If

        ' Pop removes the only queued value, leaving the stack empty as the function finishes
        ' through Finaliza and Termina.
        Select Case cNiveis.Pop()
            Case 1
                GoTo Finaliza
        End Select

    End Function

End Module
