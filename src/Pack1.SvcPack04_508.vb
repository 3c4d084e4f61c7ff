' Two schema-upgrade routines add missing columns to existing tables, and fSvcPack04 also rewrites
' its DB_VERSAO row, reporting progress through oProg. Each step checks a column with
' fSeJaExisteColuna and, if it is absent, builds an ALTER TABLE from the fragments returned by
' InicializaVariaveis and the types produced by fTpDado. The step then pushes the number of its
' resume label onto a local stack and jumps to the shared NEXT_COMANDO block. That block runs the
' statement and advances the bar, then RETORNA_COMANDO pops the number and jumps back, so GoTo
' acts as a call and return. Any runtime error lands in PROC_ERR, which lets the user skip the
' failing step or abort with the error text as the result.
Option Strict Off
Option Explicit On

Imports CRLib80
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CRProg80
Imports VBLibrary
Partial Module Pack1

    ''' <summary>
    ''' Returns an empty string on success, or a message when tablespaces are not supplied or the
    ''' user stops after an error. Steps are guarded by column checks, so a rerun issues only the
    ''' ALTERs still missing.
    ''' </summary>
    Function fSvcPack508() As String

        ' Holds the label number to resume at after NEXT_COMANDO. Exactly one number is pushed
        ' before each jump there and popped on return.
        Dim vFaseAtu As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo PROC_ERR

        Dim vSql As String = ""
        Dim vDescrFase As String = ""
        Dim vTabela As String = ""
        Dim vProgrIndex As Short

        Dim vPercInc As Double

        Dim vAux As String = ""

        Dim vPos As Short
        Dim vPIniPrim As Short

        Dim vAlt As String = ""
        Dim vAP As String = ""
        Dim vInc As String = ""
        Dim vFP As String = ""

        Dim vErro As String = ""

        'Iniciar Objeto de progresso
        With oProg
            ' Puts the progress window into a non-cancellable mode. CR_Termina in PROC_EXIT closes
            ' it on every exit path that passes through there.
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #508"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Calcula o fator de incremento
        vPercInc = 20

        ' Counts statements actually executed. Skipped steps do not advance the bar, so with three
        ' ALTERs run it goes 20, 40, 60 and then jumps to 100.
        vProgrIndex = 0

        'Incrementar progresso
        oProg.CR_SetProgresso("Verificação", CShort(1 * vPercInc))
        ' Yields to the message loop so the progress window can repaint during the long-running
        ' DDL.
        VB6Methods.DoEvents6()


        ' The tablespace prompt applies only when mClasseBD is 1 and either global is blank. The
        ' form is shown modally, so gfTSStatus is read only after it closes.
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vDescrFase = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' A cancelled prompt leaves through PROC_EXIT with a plain GoTo, not Resume, because
            ' no error is active at this point.
            If gfTSStatus = False Then
                fSvcPack508 = "Tablespaces não informadas!"
                GoTo PROC_EXIT
            End If
        End If

        'Obtém o valores dos destaques para o SQL, no arquivo de configuração.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        ' Only the first new column is tested. If it exists, all twenty are assumed present, so a
        ' partly applied earlier run is not completed here.
        If Not fSeJaExisteColuna("EQUIPAMENTO", "eqiLimAereo025") Then
            vDescrFase = "Alterando EQUIPAMENTO"
            vSql = "ALTER TABLE EQUIPAMENTO" & vInc & vAP
            ' All columns of the list pass 3 as the last argument to fTpDado and only the final
            ' one passes 4. When adding a column, keep the 4 on whichever entry ends the list.
            vSql = vSql & "eqiLimAereo025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimAereo160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "eqiLimOsseo160 " & fTpDado(3, 0, False, 4)
            ' vFP closes the clause opened by vInc and vAP. All three come from
            ' InicializaVariaveis, so the same concatenation serves each database class.
            vSql = vSql & vFP
            ' Pushing 1 makes RETORNA_COMANDO jump to label 1 after execution, continuing with the
            ' next table check.
            vFaseAtu.Push(1)
            GoTo NEXT_COMANDO

        End If
1:
        ' Like the EQUIPAMENTO step, the check uses one sentinel column to decide whether to add
        ' the whole group of right and left ear columns in one statement.
        If Not fSeJaExisteColuna("SAU_EXAME_AUDIOMETRICO", "seaODLimAereo120") Then
            vDescrFase = "Alterando SAU_EXAME_AUDIOMETRICO"
            vSql = "ALTER TABLE SAU_EXAME_AUDIOMETRICO" & vInc & vAP
            vSql = vSql & "seaODLimAereo120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereo160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseo120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseo160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereo120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereo160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseo120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseo160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoM160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimAereoA160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoM160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaODLimOsseoA160 " & fTpDado(3, 0, False, 3)

            vSql = vSql & "seaOELimAereoM025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoM160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimAereoA160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoM160 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA025 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA05 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA10 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA20 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA30 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA40 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA60 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA80 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA120 " & fTpDado(3, 0, False, 3)
            vSql = vSql & "seaOELimOsseoA160 " & fTpDado(3, 0, False, 4)
            vSql = vSql & vFP
            vFaseAtu.Push(2)
            GoTo NEXT_COMANDO

        End If
2:
        ' The single-column statement passes 4 as the last fTpDado argument, matching the final
        ' entry of the longer lists.
        If Not fSeJaExisteColuna("TRN_EVENTO", "eveHorasEvento") Then
            vDescrFase = "Alterando TRN_EVENTO"
            vSql = "ALTER TABLE TRN_EVENTO" & vInc & vAP
            vSql = vSql & "eveHorasEvento " & fTpDado(7, 0, False, 4)
            vSql = vSql & vFP
            vFaseAtu.Push(3)
            GoTo NEXT_COMANDO

        End If
3:
        '---------------------------------------------------------------
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' Reached only after label 3, that is after every step has been either executed or
        ' skipped. The empty result signals success to the caller.
        fSvcPack508 = ""

' Shared exit used by the tablespace cancel, normal completion and an abort from PROC_ERR. It
' always terminates the progress object before returning.
PROC_EXIT:
        oProg.CR_Termina()
        Exit Function

' The message combines the error number, its description, the step description and the SQL that
' was being run. For example, "(-2147217900)-..." followed by "Processo: Alterando TRN_EVENTO" and
' the ALTER text.
PROC_ERR:

        vErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                    & "Processo: " & vDescrFase & vbNewLine _
                    & vSql

        ' Answering Yes resumes at the statement after the one that raised. If Execute failed, the
        ' code continues into the progress update and RETORNA_COMANDO, so the failed step counts
        ' as done and the next check runs.
        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        ' Answering No returns the error text as the function result and leaves through PROC_EXIT.
        fSvcPack508 = vErro
        Resume PROC_EXIT

' Every statement goes first to AtualizaPostgres and then to mHdlADO.Execute in that order. Any
' failure in either jumps to PROC_ERR with vSql still holding the statement for the message.
NEXT_COMANDO:
        'Codigo principal 
        AtualizaPostgres(vSql)
        mHdlADO.Execute(vSql)

        ' For mClasseBD 0 only, a CREATE TABLE statement has its table name cut out and passed to
        ' sSetPermiteStrNula. ALTER statements fail the InStr test and skip this.
        If mClasseBD = 0 Then
            vPos = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            If vPos <> 0 Then
                vPIniPrim = InStr(vSql, "(")
                ' Suppose the keyword starts at position 1 with length L and the first "(" is at
                ' 30. Mid then starts at 1 + L and takes 30 - 1 - L characters, which is the text
                ' between the keyword and the parenthesis. Trim then leaves the bare table name.
                vAux = Trim(Mid(vSql, vPos + Len("CREATE " & mTableComplemento & " TABLE"), vPIniPrim - vPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vAux)
            End If

        End If

        ' The index is a Short multiplied by the Double increment and converted with CShort, which
        ' rounds. A fourth executed statement would request 80.
        vProgrIndex = vProgrIndex + 1
        vPos = oProg.CR_SetProgresso(vDescrFase, CShort(vProgrIndex * vPercInc))
        VB6Methods.DoEvents6()


        GoTo RETORNA_COMANDO
' Each of these copy routines ends by jumping to RETORNA_COMANDO, so the phase stack still decides
' where execution continues. PK_RECRIA_REG reloads vTabela from its T_ copy and drops the copy.
PK_RECRIA_REG:
        vSql = "INSERT INTO " & vTabela & " SELECT * FROM T_" & vTabela
        mHdlADO.Execute(vSql)
        mHdlADO.Execute("DROP TABLE T_" & vTabela)
        VB6Methods.DoEvents6()
        GoTo RETORNA_COMANDO
PK_SALVA_REG:
        vSql = "SELECT * INTO T_" & vTabela & " FROM " & vTabela
        mHdlADO.Execute(vSql)
        mHdlADO.Execute("DROP TABLE " & vTabela)
        VB6Methods.DoEvents6()
        GoTo RETORNA_COMANDO
' For mClasseBD 1 the rows are copied into T_<table> with CREATE TABLE AS and then deleted,
' keeping the original table. Otherwise SELECT INTO makes the copy and the original table is
' dropped.
SALVA_REG:
        If mClasseBD = 1 Then
            vSql = "CREATE " & mTableComplemento & " TABLE T_" & vTabela & " AS SELECT * FROM " & vTabela
            mHdlADO.Execute(vSql)
            mHdlADO.Execute("DELETE FROM " & vTabela)
        Else
            vSql = "SELECT * INTO T_" & vTabela & " FROM " & vTabela
            mHdlADO.Execute(vSql)
            mHdlADO.Execute("DROP TABLE " & vTabela)
        End If
        VB6Methods.DoEvents6()

RETORNA_COMANDO:
        ' An empty stack means NEXT_COMANDO was reached without a pushed label, so error 3 is
        ' raised and routed to PROC_ERR instead of popping.
        If vFaseAtu.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop removes the label number, so the stack is empty again once control is back in the
        ' main sequence.
        Select Case vFaseAtu.Pop

            Case 1
                GoTo 1

            Case 2
                GoTo 2

            Case 3
                GoTo 3

        End Select

    End Function

    ''' <summary>
    ''' Adds four PESSOA_FUNC columns, each with its own existence check. It then always replaces
    ''' the '7700SP4' row in DB_VERSAO, even when no column was added.
    ''' </summary>
    Function fSvcPack04() As String

        Dim vFaseAtu As Stack(Of Integer) = New Stack(Of Integer)

        On Error GoTo PROC_ERR

        Dim vSql As String = ""
        Dim vDescrFase As String = ""
        Dim vTabela As String = ""
        Dim vProgrIndex As Short

        Dim vPercInc As Double

        Dim vAux As String = ""

        Dim vPos As Short
        Dim vPIniPrim As Short

        Dim vAlt As String = ""
        Dim vAP As String = ""
        Dim vInc As String = ""
        Dim vFP As String = ""

        Dim vErro As String = ""

        'Iniciar Objeto de progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #4"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        'Calcula o fator de incremento
        vPercInc = 100 / 6

        ' With six progress steps, CShort(n * 100 / 6) yields 17, 33, 50, 67, 83 and 100 for n
        ' from 1 to 6.
        vProgrIndex = 0

        'Incrementar progresso
        oProg.CR_SetProgresso("Verificação", CShort(1 * vPercInc))
        VB6Methods.DoEvents6()


        ' This uses the same tablespace prompt and cancel path as fSvcPack508.
        If (mClasseBD = 1) And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vDescrFase = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack04 = "Tablespaces não informadas!"
                GoTo PROC_EXIT
            End If
        End If

        'Obtém o valores dos destaques para o SQL, no arquivo de configuração.
        InicializaVariaveis(vAlt, vInc, vAP, vFP)

        'Pacote 4
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuCodTime") Then
            vDescrFase = "Alterando PESSOA_FUNC"
            vSql = "ALTER TABLE PESSOA_FUNC" & vInc & vAP
            ' Each column here gets its own ALTER and label, so a failure skipped in PROC_ERR
            ' affects only that column.
            vSql = vSql & "pfuCodTime " & fTpDado(10, 17, False, 4)
            vSql = vSql & vFP
            vFaseAtu.Push(1)
            GoTo NEXT_COMANDO

        End If
1:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuTipoCCorrente") Then
            vDescrFase = "Alterando PESSOA_FUNC"
            vSql = "ALTER TABLE PESSOA_FUNC" & vInc & vAP
            vSql = vSql & "pfuTipoCCorrente " & fTpDado(3, 0, False, 4)
            vSql = vSql & vFP
            vFaseAtu.Push(2)
            GoTo NEXT_COMANDO

        End If
2:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuIDFuncionario") Then
            vDescrFase = "Alterando PESSOA_FUNC"
            vSql = "ALTER TABLE PESSOA_FUNC" & vInc & vAP
            vSql = vSql & "pfuIDFuncionario " & fTpDado(10, 20, False, 4)
            vSql = vSql & vFP
            vSql = vSql
            vFaseAtu.Push(3)
            GoTo NEXT_COMANDO

        End If
3:
        If Not fSeJaExisteColuna("PESSOA_FUNC", "pfuIDFuncionarioData") Then
            vDescrFase = "Alterando PESSOA_FUNC"
            vSql = "ALTER TABLE PESSOA_FUNC" & vInc & vAP
            vSql = vSql & "pfuIDFuncionarioData " & fTpDado(8, 0, False, 4)
            vSql = vSql & vFP
            vSql = vSql
            vFaseAtu.Push(4)
            GoTo NEXT_COMANDO

        End If
4:
        '---------------------------------------------------------------
        vDescrFase = "Alterando DB_VERSAO"
        ' The old row is deleted before the insert, so repeated runs do not accumulate '7700SP4'
        ' rows. These two steps have no existence check and run on every call.
        vSql = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7700SP4'"
        vFaseAtu.Push(5)
        GoTo NEXT_COMANDO
5:
        vSql = "INSERT INTO DB_VERSAO VALUES("
        ' Today's date is formatted as dd/mm/yyyy and then passed through CR_fFormatDataEdit with
        ' mClasseBD, producing the literal for the current database class.
        vSql = vSql & "'7700SP4'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        vFaseAtu.Push(6)
        GoTo NEXT_COMANDO
        '---------------------------------------------------------------
6:
        ' Label 6 is reached only by popping 6 after the DB_VERSAO insert, so the bar reaches 100
        ' only once the version row has been written.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack04 = ""

PROC_EXIT:
        oProg.CR_Termina()
        Exit Function

PROC_ERR:

        vErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
                    & "Processo: " & vDescrFase & vbNewLine _
                    & vSql

        If VB6Methods.MsgBox6(vErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        ' On abort, the caller receives the error text and DB_VERSAO may still lack the row if the
        ' failure came after the delete.
        fSvcPack04 = vErro
        Resume PROC_EXIT

NEXT_COMANDO:
        'Codigo principal 
        AtualizaPostgres(vSql)
        mHdlADO.Execute(vSql)

        ' This is the same table-name extraction as in fSvcPack508, done only for mClasseBD 0 and
        ' only for CREATE TABLE text.
        If mClasseBD = 0 Then
            vPos = InStr(vSql, "CREATE " & mTableComplemento & " TABLE")
            If vPos <> 0 Then
                vPIniPrim = InStr(vSql, "(")
                vAux = Trim(Mid(vSql, vPos + Len("CREATE " & mTableComplemento & " TABLE"), vPIniPrim - vPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(vAux)
            End If

        End If

        ' As in fSvcPack508, only executed statements advance the bar. If all columns already
        ' exist, just the two version statements move it, to about 17 and then 33.
        vProgrIndex = vProgrIndex + 1
        vPos = oProg.CR_SetProgresso(vDescrFase, CShort(vProgrIndex * vPercInc))
        VB6Methods.DoEvents6()


        GoTo RETORNA_COMANDO
PK_RECRIA_REG:
        vSql = "INSERT INTO " & vTabela & " SELECT * FROM T_" & vTabela
        mHdlADO.Execute(vSql)
        mHdlADO.Execute("DROP TABLE T_" & vTabela)
        VB6Methods.DoEvents6()
        GoTo RETORNA_COMANDO
PK_SALVA_REG:
        vSql = "SELECT * INTO T_" & vTabela & " FROM " & vTabela
        mHdlADO.Execute(vSql)
        mHdlADO.Execute("DROP TABLE " & vTabela)
        VB6Methods.DoEvents6()
        GoTo RETORNA_COMANDO
SALVA_REG:
        If mClasseBD = 1 Then
            vSql = "CREATE " & mTableComplemento & " TABLE T_" & vTabela & " AS SELECT * FROM " & vTabela
            mHdlADO.Execute(vSql)
            mHdlADO.Execute("DELETE FROM " & vTabela)
        Else
            vSql = "SELECT * INTO T_" & vTabela & " FROM " & vTabela
            mHdlADO.Execute(vSql)
            mHdlADO.Execute("DROP TABLE " & vTabela)
        End If
        VB6Methods.DoEvents6()

RETORNA_COMANDO:
        ' As in fSvcPack508, a missing label number raises error 3 instead of popping an empty
        ' stack.
        If vFaseAtu.Count = 0 Then
            Err.Raise(3)
        End If

        ' The cases cover labels 1 to 6, one for each Push in the main sequence. A new step needs
        ' both a new label number and a matching Case here.
        Select Case vFaseAtu.Pop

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

        End Select

    End Function


End Module
