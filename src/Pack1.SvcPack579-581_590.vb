' Four schema-update routines each guard their work with existence checks, so running one again
' skips what is already done. Two add a column (579, 590), one creates a table (581), and one
' rebuilds and seeds a lookup table plus a security-resource row (580), all through the ADO
' connection mHdlADO while reporting progress on oProg. Each function emulates subroutine calls
' with a Stack(Of Integer): a step builds sComando, pushes a return code and jumps to
' ExecutaComando, which runs the command, advances the bar, pops the code and jumps to the next
' step. A function returns "" when it finishes and the error or cancel text otherwise, and every
' exit path passes through oProg.CR_Termina. In 580 and 581 the tablespace prompt must come before
' the DDL, because their mClasseBD = 1 CREATE statements embed gsTSINDEX and gsTSDADOS.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack1
	
	
	''' <summary>
	''' Adds the DEPENDENTE column only when fSeJaExisteColuna returns False; otherwise control
	''' falls straight into Rotina_Erro and the function returns "" with no command run.
	''' </summary>
	Public Function fSvcPack579() As String
' Return-address stack for the GoTo-based subroutine: the value pushed before GoTo ExecutaComando
' names where to continue once the command has run; this function uses only 1, meaning finish.
Dim PilhaRetorno As New Stack(Of Integer)

' Installed first, so a failure anywhere after this point, including in the progress-window setup,
' lands in TrataErro.
On Error GoTo TrataErro

Dim sComando As String = ""
Dim iPos1 As Short
Dim iPos2 As Short
Dim sTabela As String = ""
Dim sMsgSistema As String = ""
Dim sProcesso As String = ""
Dim iSeq As Short
Dim nInc As Double
Dim sAlt As String = ""
Dim sFP As String = ""
Dim sAP As String = ""
Dim sInc As String = ""


With oProg
.CR_iAtivaGlobal = False
.CR_iPermiteInterromper = False
.CR_iTituloJanela = "Atualização 579"
.CR_iTituloProcesso = "Atualizando tabelas..."
End With
' Inicializando controle de nro sequencial
nInc = 100
' With a single possible command, nInc = 100 puts the bar at 100 already at the Verificação step,
' and iSeq * nInc after the one ALTER is again 100.
iSeq = 0
oProg.CR_SetProgresso("Verificação", CShort(nInc * 1))
VB6Methods.DoEvents6()

' Verificação sobre TABLESPACE - essa aqui um pouco mais complicada
'  verificar Regra de negócio
If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
    sProcesso = "Solicitação Tablespaces"
    My.Forms.SPTablespace.Show(1, Nothing)
    ' Only gfTSStatus is checked after the form. When it is False, the function closes the progress
    ' window and returns before any DDL.
    If gfTSStatus = False Then
        fSvcPack579 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
    End If
End If
' Aqui a parte de código das atualizações nas tabelas
' Selecionando variaveis para o tipo de conexao
Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
'-------------------------------------------------------------------------------
' Rotina: MANUTENCAO DO BANCO - ATUALIZAÇÕES RELEASE 579
'-------------------------------------------------------------------------------
If Not fSeJaExisteColuna("DEPENDENTE", "depDataExcAssMedDirf") Then
    ' The statement is assembled from sInc, sAP and sFP, the variables passed to
    ' InicializaVariaveis just above: two go between table name and column, and sFP follows the
    ' type.
    sProcesso = "Alterando DEPENDENTE"
    sComando = "ALTER TABLE DEPENDENTE" & sInc & sAP
    sComando = sComando & "depDataExcAssMedDirf " & fTpDado(8, 0, False, 2)
    sComando = sComando & sFP
    ' Code 1 sends the dispatcher at the end of ExecutaComando to Rotina_Erro, which is the normal
    ' finish.
    PilhaRetorno.Push(1)
    GoTo ExecutaComando
End If


' Reached both when the column already exists and after the ALTER has run; despite the label, this
' is the success exit that returns "".
Rotina_Erro:
fSvcPack579 = ""
TerminaSVCPack:
    oProg.CR_Termina()
    
    Exit Function
TrataErro:
' The message carries the error number, the step name in sProcesso and the exact SQL, so sProcesso
' must be set before each command is built for the text to name the right step.
sMsgSistema = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
              "Processo: " & sProcesso & vbNewLine & _
              sComando
If VB6Methods.MsgBox6(sMsgSistema & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
    ' Resume Next restarts at the statement after the one that failed; after a failed Execute that
    ' is the CREATE check, so the progress update, pop and dispatch still run and the update
    ' carries on.
    Resume Next
End If
fSvcPack579 = sMsgSistema
' Resume, unlike GoTo, clears the pending error before jumping to the common exit, which closes
' the progress window and returns sMsgSistema.
Resume TerminaSVCPack

' Shared subroutine body reached only by GoTo after a push; AtualizaPostgres receives the same
' command text before mHdlADO executes it.
ExecutaComando:
    ' So deve entrar aqui qdo precisa realmente fazer algum update senão tem que pular para
    '  "Rotina_Erro:"
    AtualizaPostgres(sComando)
    
    mHdlADO.Execute(sComando)
    
    ' Only for mClasseBD = 0 and only for CREATE statements is the new table's name cut out and
    ' handed to sSetPermiteStrNula, right after the table exists; ALTER, DROP and INSERT commands
    ' skip this.
    If mClasseBD = 0 Then
        iPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
        If iPos1 <> 0 Then
            iPos2 = InStr(sComando, "(")
            ' The name is cut from the end of the CREATE prefix up to the first "(" and then trimmed.
            ' A "(" before the column list changes what gets passed.
            sTabela = Trim$(Mid$(sComando, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If
    ' Each executed command advances the counter by one, and CR_SetProgresso receives the rounded
    ' CShort of iSeq * nInc.
    iSeq = iSeq + 1
    iPos1 = oProg.CR_SetProgresso(sProcesso, CShort(iSeq * nInc))
    VB6Methods.DoEvents6()
ExecutaAposComando:
    ' An empty stack means ExecutaComando was reached without a pushed return code; error 3 is the
    ' VB Return without GoSub error and goes to TrataErro.
    If PilhaRetorno.Count = 0 Then
        Err.Raise(3)
    End If
    ' Pop removes the code pushed by the step that just ran, so every step must push exactly once
    ' per jump here.
    Select Case PilhaRetorno.Pop
            Case 1: GoTo Rotina_Erro
    End Select
End Function

	
	
	''' <summary>
	''' Same flow as fSvcPack579 but for PESSOA_FISICA.pfiEstabilidadePCD: one guarded ALTER, then
	''' the common exit.
	''' </summary>
	Public Function fSvcPack590() As String
Dim PilhaRetorno As New Stack(Of Integer)

On Error GoTo TrataErro

Dim sComando As String = ""
Dim iPos1 As Short
Dim iPos2 As Short
Dim sTabela As String = ""
Dim sMsgSistema As String = ""
Dim sProcesso As String = ""
Dim iSeq As Short
Dim nInc As Double
Dim sAlt As String = ""
Dim sFP As String = ""
Dim sAP As String = ""
Dim sInc As String = ""


With oProg
.CR_iAtivaGlobal = False
.CR_iPermiteInterromper = False
.CR_iTituloJanela = "Atualização 590"
.CR_iTituloProcesso = "Atualizando tabelas..."
End With
' Inicializando controle de nro sequencial
nInc = 100
iSeq = 0
oProg.CR_SetProgresso("Verificação", CShort(nInc * 1))
VB6Methods.DoEvents6()

' Verificação sobre TABLESPACE - essa aqui um pouco mais complicada
'  verificar Regra de negócio
If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
    sProcesso = "Solicitação Tablespaces"
    My.Forms.SPTablespace.Show(1, Nothing)
    If gfTSStatus = False Then
        fSvcPack590 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
    End If
End If
' Aqui a parte de código das atualizações nas tabelas
' Selecionando variaveis para o tipo de conexao
Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
'-------------------------------------------------------------------------------
' Rotina: MANUTENCAO DO BANCO - ATUALIZAÇÕES RELEASE 590
'-------------------------------------------------------------------------------
If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiEstabilidadePCD") Then
    sProcesso = "Alterando PESSOA_FISICA"
    sComando = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
    sComando = sComando & "pfiEstabilidadePCD " & fTpDado(8, 0, False, 2)
    sComando = sComando & sFP
    ' After the ALTER, return code 1 leads to Rotina_Erro and a "" result.
    PilhaRetorno.Push(1)
    GoTo ExecutaComando
End If


Rotina_Erro:
fSvcPack590 = ""
TerminaSVCPack:
    oProg.CR_Termina()
    
    Exit Function
TrataErro:
sMsgSistema = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
              "Processo: " & sProcesso & vbNewLine & _
              sComando
' The question is appended directly after the SQL text, so the user sees the failing command and
' then the prompt; Yes continues, No returns the message.
If VB6Methods.MsgBox6(sMsgSistema & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
    Resume Next
End If
fSvcPack590 = sMsgSistema
Resume TerminaSVCPack

ExecutaComando:
    ' So deve entrar aqui qdo precisa realmente fazer algum update senão tem que pular para
    '  "Rotina_Erro:"
    AtualizaPostgres(sComando)
    
    ' Called without options here and its result is ignored, unlike the SELECT in fSvcPack580,
    ' which reads the returned Recordset.
    mHdlADO.Execute(sComando)
    
    If mClasseBD = 0 Then
        iPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
        If iPos1 <> 0 Then
            iPos2 = InStr(sComando, "(")
            sTabela = Trim$(Mid$(sComando, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If
    ' With nInc = 100 and one command, iSeq reaches 1 and the bar shows 100.
    iSeq = iSeq + 1
    iPos1 = oProg.CR_SetProgresso(sProcesso, CShort(iSeq * nInc))
    VB6Methods.DoEvents6()
ExecutaAposComando:
    If PilhaRetorno.Count = 0 Then
        Err.Raise(3)
    End If
    ' The only code pushed in this function is 1, so control always leaves through Rotina_Erro.
    Select Case PilhaRetorno.Pop
            Case 1: GoTo Rotina_Erro
    End Select
End Function

	
	
	''' <summary>
	''' Drops AVD_CONCEITO_AVALIACAO if present, recreates it, inserts codes 1 to 9 and adds the
	''' SIS_RECURSO_SISTEMA entry for module 18 when absent; the chain of return codes 1 to 12 fixes
	''' that order.
	''' </summary>
	Public Function fSvcPack580() As String
Dim PilhaRetorno As New Stack(Of Integer)

On Error GoTo TrataErro

Dim rsADO As Recordset
Dim sComando As String = ""
Dim iPos1 As Short
Dim iPos2 As Short
Dim sTabela As String = ""
Dim sMsgSistema As String = ""
Dim sProcesso As String = ""
Dim iSeq As Short
Dim nInc As Double
Dim sAlt As String = ""
Dim sFP As String = ""
Dim sAP As String = ""
Dim sInc As String = ""


With oProg
.CR_iAtivaGlobal = False
.CR_iPermiteInterromper = False
.CR_iTituloJanela = "Atualização 580"
.CR_iTituloProcesso = "Atualizando tabelas..."
End With
' Inicializando controle de nro sequencial
nInc = 100 / 12
iSeq = 0
oProg.CR_SetProgresso("Verificação", CShort(nInc * 1))
VB6Methods.DoEvents6()

' Verificação sobre TABLESPACE - essa aqui um pouco mais complicada
'  verificar Regra de negócio
If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
    sProcesso = "Solicitação Tablespaces"
    My.Forms.SPTablespace.Show(1, Nothing)
    If gfTSStatus = False Then
        fSvcPack580 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
    End If
End If
' Aqui a parte de código das atualizações nas tabelas
' Selecionando variaveis para o tipo de conexao
Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
'-------------------------------------------------------------------------------
' Rotina: MANUTENCAO DO BANCO - ATUALIZAÇÕES RELEASE 580
'-------------------------------------------------------------------------------
If fSeJaExisteTabela("AVD_CONCEITO_AVALIACAO") Then
    sProcesso = "Excluindo AVD_CONCEITO_AVALIACAO"
    sComando = "DROP TABLE AVD_CONCEITO_AVALIACAO "
    PilhaRetorno.Push(1)
    GoTo ExecutaComando
End If


' Reached by falling through when no table existed, or via code 1 after the DROP; if a DROP failed
' and the user continued, the table is still there, the Else goes to Rotina_Erro, and the inserts
' and security row are skipped.
CriaTabela1:
If Not fSeJaExisteTabela("AVD_CONCEITO_AVALIACAO") Then
    sProcesso = "Criando AVD_CONCEITO_AVALIACAO"
    sComando = "CREATE " & mTableComplemento & " TABLE AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito " & fTpDado(3, 3, True, 0)
    sComando = sComando & "Descricao " & fTpDado(10, 50, False, 0)
    sComando = sComando & "Constraint PK_AVD_CONCEITO "
    sComando = sComando & "Primary Key(CodConceito)"
    ' For mClasseBD = 1 the primary-key index goes to gsTSINDEX inside the parentheses and the
    ' table to gsTSDADOS after the closing one; other classes just close the parenthesis.
    If mClasseBD = 1 Then
        sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
        sComando = sComando & ") TABLESPACE " & gsTSDADOS
    Else
        sComando = sComando & ")"
    End If
    ' Code 2 continues at the first INSERT once the table exists.
    PilhaRetorno.Push(2)
    GoTo ExecutaComando
Else
    GoTo Rotina_Erro
End If


InsereTabela1_SQL1:
    ' Each InsereTabela1 block adds one fixed row and pushes the code of the next block, so rows
    ' go in as 1 to 9; sProcesso is not changed, so progress and error text keep naming the create
    ' step.
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "1,"
    sComando = sComando & "'Ruim: Não atende as expectativas.'"
    sComando = sComando & ")"
    PilhaRetorno.Push(3)
    GoTo ExecutaComando


InsereTabela1_SQL2:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "2,"
    sComando = sComando & "'Regular: Atende as expectativas parcialmente.'"
    sComando = sComando & ")"
    PilhaRetorno.Push(4)
    GoTo ExecutaComando


InsereTabela1_SQL3:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "3,"
    sComando = sComando & "'Bom: Atende as expectativas.'"
    sComando = sComando & ")"
    PilhaRetorno.Push(5)
    GoTo ExecutaComando


InsereTabela1_SQL4:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "4,"
    sComando = sComando & "'Ótimo: Atende as expectativas plenamente.'"
    sComando = sComando & ")"
    PilhaRetorno.Push(6)
    GoTo ExecutaComando


InsereTabela1_SQL5:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "5,"
    sComando = sComando & "'Excelente: Supera as expectativas.'"
    sComando = sComando & ")"
    PilhaRetorno.Push(7)
    GoTo ExecutaComando


InsereTabela1_SQL6:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "6,"
    ' Codes 6 to 9 are inserted with '' for Descricao, so only codes 1 to 5 carry a description.
    sComando = sComando & "''"
    sComando = sComando & ")"
    PilhaRetorno.Push(8)
    GoTo ExecutaComando


InsereTabela1_SQL7:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "7,"
    sComando = sComando & "''"
    sComando = sComando & ")"
    PilhaRetorno.Push(9)
    GoTo ExecutaComando


InsereTabela1_SQL8:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "8,"
    sComando = sComando & "''"
    sComando = sComando & ")"
    PilhaRetorno.Push(10)
    GoTo ExecutaComando


InsereTabela1_SQL9:
    sComando = "INSERT INTO " & "AVD_CONCEITO_AVALIACAO "
    sComando = sComando & "("
    sComando = sComando & "CodConceito,"
    sComando = sComando & "Descricao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "9,"
    sComando = sComando & "''"
    sComando = sComando & ")"
    ' Code 11 leaves the insert chain and continues at Seguranca.
    PilhaRetorno.Push(11)
    GoTo ExecutaComando


Seguranca:
sComando = "SELECT NroModulo, ItemKey"
sComando = sComando & " FROM " & "SIS_RECURSO_SISTEMA"
sComando = sComando & " WHERE " & "NroModulo = 18"
sComando = sComando & " AND " & "ItemKey = 'M18.01.025.000'"
' This SELECT bypasses ExecutaComando: it goes straight to mHdlADO, does not pass through
' AtualizaPostgres and does not advance iSeq, though an error here still reaches TrataErro.
rsADO = mHdlADO.Execute(sComando, , 0)
If rsADO.EOF Then
    If Not rsADO Is Nothing Then rsADO.Close()
    sComando = "INSERT INTO " & "SIS_RECURSO_SISTEMA "
    sComando = sComando & "("
    sComando = sComando & "NroModulo,"
    sComando = sComando & "RootKey,"
    sComando = sComando & "ItemKey,"
    sComando = sComando & "Indentacao,"
    sComando = sComando & "NodoFolha,"
    sComando = sComando & "ItemID,"
    sComando = sComando & "Descricao,"
    sComando = sComando & "TratamSeguranca,"
    sComando = sComando & "PrivilegioPadrao"
    sComando = sComando & ")"
    sComando = sComando & " VALUES "
    sComando = sComando & "("
    sComando = sComando & "18,"
    sComando = sComando & "'M18.01.000.000',"
    sComando = sComando & "'M18.01.025.000',"
    sComando = sComando & "2,"
    sComando = sComando & "1,"
    sComando = sComando & "'CONCEITOAV',"
    sComando = sComando & "'Conceitos de Avaliação',"
    sComando = sComando & "0,"
    sComando = sComando & "'1111'"
    sComando = sComando & ")"
    ' Code 12 ends the chain at Rotina_Erro after the resource insert.
    PilhaRetorno.Push(12)
    GoTo ExecutaComando
End If
' When the row already exists, the recordset is closed here and control falls into Rotina_Erro,
' returning "".
rsADO.Close()

Rotina_Erro:
fSvcPack580 = ""
TerminaSVCPack:
    oProg.CR_Termina()
    
    Exit Function
TrataErro:
sMsgSistema = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
              "Processo: " & sProcesso & vbNewLine & _
              sComando
If VB6Methods.MsgBox6(sMsgSistema & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
    Resume Next
End If
fSvcPack580 = sMsgSistema
Resume TerminaSVCPack

ExecutaComando:
    ' So deve entrar aqui qdo precisa realmente fazer algum update senão tem que pular para
    '  "Rotina_Erro:"
    AtualizaPostgres(sComando)
    
    mHdlADO.Execute(sComando)
    
    If mClasseBD = 0 Then
        iPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
        If iPos1 <> 0 Then
            iPos2 = InStr(sComando, "(")
            ' Example: for "CREATE <c> TABLE AVD_CONCEITO_AVALIACAO (", with the prefix at iPos1
            ' and L characters long, Mid starts at iPos1 + L and takes iPos2 - iPos1 - L
            ' characters, which is everything up to just before "("; Trim leaves
            ' AVD_CONCEITO_AVALIACAO.
            sTabela = Trim$(Mid$(sComando, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If
    iSeq = iSeq + 1
    iPos1 = oProg.CR_SetProgresso(sProcesso, CShort(iSeq * nInc))
    VB6Methods.DoEvents6()
ExecutaAposComando:
    If PilhaRetorno.Count = 0 Then
        Err.Raise(3)
    End If
    ' Codes map one to one onto the steps in order; a new step needs its own code and a Case here,
    ' or Select matches nothing and execution reaches End Function without passing TerminaSVCPack.
    Select Case PilhaRetorno.Pop
            Case 1: GoTo CriaTabela1
            Case 2: GoTo InsereTabela1_SQL1
            Case 3: GoTo InsereTabela1_SQL2
            Case 4: GoTo InsereTabela1_SQL3
            Case 5: GoTo InsereTabela1_SQL4
            Case 6: GoTo InsereTabela1_SQL5
            Case 7: GoTo InsereTabela1_SQL6
            Case 8: GoTo InsereTabela1_SQL7
            Case 9: GoTo InsereTabela1_SQL8
            Case 10: GoTo InsereTabela1_SQL9
            Case 11: GoTo Seguranca
            Case 12: GoTo Rotina_Erro
    End Select
End Function

	
	
	''' <summary>
	''' Creates SAU_POS_ACIDENTE_TRABALHO only when fSeJaExisteTabela returns False; when it exists,
	''' the function only closes the progress window and returns "".
	''' </summary>
	Public Function fSvcPack581() As String
Dim PilhaRetorno As New Stack(Of Integer)

On Error GoTo TrataErro

Dim sComando As String = ""
Dim iPos1 As Short
Dim iPos2 As Short
Dim sTabela As String = ""
Dim sMsgSistema As String = ""
Dim sProcesso As String = ""
Dim iSeq As Short
Dim nInc As Double
Dim sAlt As String = ""
Dim sFP As String = ""
Dim sAP As String = ""
Dim sInc As String = ""


With oProg
.CR_iAtivaGlobal = False
.CR_iPermiteInterromper = False
.CR_iTituloJanela = "Atualização 581"
.CR_iTituloProcesso = "Atualizando tabelas..."
End With
' Inicializando controle de nro sequencial
nInc = 100
iSeq = 0
oProg.CR_SetProgresso("Verificação", CShort(nInc * 1))
VB6Methods.DoEvents6()

' Verificação sobre TABLESPACE - essa aqui um pouco mais complicada
'  verificar Regra de negócio
If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
    sProcesso = "Solicitação Tablespaces"
    My.Forms.SPTablespace.Show(1, Nothing)
    If gfTSStatus = False Then
        fSvcPack581 = "Tablespaces não informadas!"
        oProg.CR_Termina()
        Exit Function
    End If
End If
' Aqui a parte de código das atualizações nas tabelas
' Selecionando variaveis para o tipo de conexao
Call InicializaVariaveis(sAlt, sInc, sAP, sFP)
'-------------------------------------------------------------------------------
' Rotina: MANUTENCAO DO BANCO - ATUALIZAÇÕES RELEASE 581
'-------------------------------------------------------------------------------
If Not fSeJaExisteTabela("SAU_POS_ACIDENTE_TRABALHO") Then
    sProcesso = "Criando SAU_POS_ACIDENTE_TRABALHO"
    sComando = "CREATE " & mTableComplemento & " TABLE SAU_POS_ACIDENTE_TRABALHO "
    sComando = sComando & "("
    ' The five primary-key columns pass True as the third fTpDado argument and TextoSequencia
    ' passes False, the same split as CodConceito and Descricao in fSvcPack580.
    sComando = sComando & "CodPessoa " & fTpDado(4, 0, True, 0)
    sComando = sComando & "DataInicioAfast " & fTpDado(8, 0, True, 0)
    sComando = sComando & "TipoAfastamento " & fTpDado(10, 2, True, 0)
    sComando = sComando & "TipoTexto " & fTpDado(3, 0, True, 0)
    sComando = sComando & "NumeroSequencia " & fTpDado(4, 0, True, 0)
    sComando = sComando & "TextoSequencia " & fTpDado(10, 250, False, 0)
    sComando = sComando & "Constraint PK_SAU_POS_ACID "
    sComando = sComando & "Primary Key(CodPessoa, DataInicioAfast, TipoAfastamento, TipoTexto, NumeroSequencia)"
    ' Same placement as in fSvcPack580: index tablespace inside the parentheses, data tablespace
    ' after the closing one.
    If mClasseBD = 1 Then
        sComando = sComando & " USING INDEX TABLESPACE " & gsTSINDEX
        sComando = sComando & ") TABLESPACE " & gsTSDADOS
    Else
        sComando = sComando & ")"
    End If
    ' Code 1 returns to Rotina_Erro once the CREATE has run.
    PilhaRetorno.Push(1)
    GoTo ExecutaComando
End If


Rotina_Erro:
fSvcPack581 = ""
TerminaSVCPack:
    oProg.CR_Termina()
    
    Exit Function
TrataErro:
sMsgSistema = "(" & Err.Number & ")-" & Err.Description & vbNewLine & _
              "Processo: " & sProcesso & vbNewLine & _
              sComando
If VB6Methods.MsgBox6(sMsgSistema & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
    Resume Next
End If
fSvcPack581 = sMsgSistema
Resume TerminaSVCPack

ExecutaComando:
    ' So deve entrar aqui qdo precisa realmente fazer algum update senão tem que pular para
    '  "Rotina_Erro:"
    AtualizaPostgres(sComando)
    
    mHdlADO.Execute(sComando)
    
    ' This is a CREATE, so for mClasseBD = 0 sSetPermiteStrNula receives
    ' SAU_POS_ACIDENTE_TRABALHO, cut from between TABLE and the first "(".
    If mClasseBD = 0 Then
        iPos1 = InStr(sComando, "CREATE " & mTableComplemento & " TABLE")
        If iPos1 <> 0 Then
            iPos2 = InStr(sComando, "(")
            sTabela = Trim$(Mid$(sComando, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
            sSetPermiteStrNula(sTabela)
        End If
    End If
    ' A single command with nInc = 100 moves the bar to 100.
    iSeq = iSeq + 1
    iPos1 = oProg.CR_SetProgresso(sProcesso, CShort(iSeq * nInc))
    VB6Methods.DoEvents6()
ExecutaAposComando:
    If PilhaRetorno.Count = 0 Then
        Err.Raise(3)
    End If
    ' Only code 1 exists here, so after the CREATE control returns through Rotina_Erro to the
    ' common exit.
    Select Case PilhaRetorno.Pop
            Case 1: GoTo Rotina_Erro
    End Select
End Function
End Module
