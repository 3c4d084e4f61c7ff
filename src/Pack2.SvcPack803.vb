' Applies schema step 80.3 to the database reached through mHdlADO. It adds columns, redefines
' existing process-number columns through sAlt, drops tables that are out of date, creates new
' tables with their indexes, and finally rewrites the SIS_CONTROLE_SERVICO row for service 803.
' fSvcPack803 builds each statement in sSQL, pushes a step number on PilhaRetorno and jumps to
' TrataExecSQL. That block executes the text, advances the progress window and pops the number to
' jump back to the label carrying it, so the 84 steps run strictly in source order. Most steps are
' guarded by fSeJaExisteColuna or fSeJaExisteTabela, so a rerun skips most of the work already
' present. Any runtime error lands in TrataErro, which lets the user continue with the next
' statement or stop; the function returns an empty string on completion and a message otherwise.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Partial Module Pack2
    ' fTpDado type codes.
    Private Const TPCHAR As Short = 10
    ''' <summary>
    ''' Every column definition below passes one of these five constants as the first argument of
    ''' fTpDado, with a length that is nonzero only for TPCHAR. TPINTEGER appears only inside CREATE
    ''' TABLE statements.
    ''' </summary>
    Private Const TPDATE As Short = 8
    Private Const TPDOUBLE As Short = 7
    Private Const TPINTEGER As Short = 4
    Private Const TPSMALLINT As Short = 3
	
	
	'-----------------------------------------
	'80.3
	'-----------------------------------------
	Function fSvcPack803() As String
		' sSQL holds the one statement being built. TrataExecSQL executes exactly its current text
		' and TrataErro prints it, so each step must finish assembling sSQL before jumping there.
		Dim sSQL As String
		' sNomeTabela is written only in TrataExecSQL, from the text of a CREATE TABLE statement,
		' and is read only by the sSetPermiteStrNula call there.
		Dim sNomeTabela As String
		Dim sAlt As String
		Dim sInc As String
		' sFP and sAP are filled once by InicializaVariaveis and never reassigned, so every ALTER
		' in the function shares the same opening and closing fragments.
		Dim sFP As String
		Dim sAP As String
		' sProcesso labels the current step for the progress window and for TrataErro's message.
		' The DROP statements nested inside a column check do not set it, so during those drops it
		' still shows the label of the previous step.
		Dim sProcesso As String
        ' sErro is assembled only in TrataErro and becomes the return value when the user declines
        ' to continue.
        Dim sErro As String

        ' PilhaRetorno stands in for a subroutine return address. Each step pushes its number
        ' right before GoTo TrataExecSQL, and TrataExecSQL pops it once to pick the label to
        ' resume at. Because every push is followed by exactly one pop, the stack holds at most
        ' one number at a time.
        Dim PilhaRetorno As New Stack(Of Integer)
		
		' iPosIni and iPos are used only inside TrataExecSQL. iPosIni also receives the return value of
		' CR_SetProgresso there.
		Dim iPos As Short
		Dim iPosIni As Short
        ' iCont counts statements that reached the end of TrataExecSQL's execute, including ones
        ' whose failure the user chose to continue past. Its maximum here is 84, well within
        ' Short.
        Dim iCont As Short

        ' This is the progress step size, 100 / 84. After the nth executed statement the position
        ' is n times that, so it reaches 100 only when all 84 run. Steps skipped by a schema check
        ' do not count, so the final position depends on how much of the schema already existed.
        Dim dProgresso As Double
		
		' The handler covers the whole body, including the tablespace dialog and every fSeJaExiste
		' check, not only the executed statements.
		On Error GoTo TrataErro
		
		' Starting every string empty means an error raised before the first step prints blank
		' Processo and SQL lines in TrataErro's message.
		sSQL = ""
		sNomeTabela = ""
		sAlt = ""
		sInc = ""
		sFP = ""
		sAP = ""
        sErro = ""
		sProcesso = ""
		
		' The window is set up before any statement runs. Saida closes it with CR_Termina on every
		' exit except the tablespace return below, which closes it itself.
		With oProg
			' Title and heading are set once here. Each later CR_SetProgresso call passes only the
			' step label and the position.
			.CR_iAtivaGlobal = False
			.CR_iPermiteInterromper = False
			.CR_iTituloJanela = "Atualização 803"
			.CR_iTituloProcesso = "Atualizando tabelas..."
		End With
		
		' With 84 steps the increment is about 1.1905. If rubESNroProcesso15INSS is absent, the 46
		' redefinition steps are skipped and at most 38 statements run, so the bar stops near 38 ×
		' 1.1905 ≈ 45.2. The smallest possible run executes only the DELETE and INSERT of the
		' control row and ends near 2.38.
		dProgresso = 100 / 84
		iCont = 0
		
        ' The first position, one step, is the same one shown after the first executed statement.
        ' iCont starts at 0 and is incremented before each update.
        CRRotinas.oProg.CR_SetProgresso("Verificação", dProgresso * 1)
		' This first position is shown before the tablespace check, so it is already visible if
		' the run ends at the tablespace return.
		DoEvents6()
		
		'Tablespace---------------------------------------------------------------------
		If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
			sProcesso = "Solicitação Tablespaces"
			' Show with 1 opens SPTablespace modally, so execution waits here until it closes.
			' Afterwards only gfTSStatus is checked, not the two names themselves.
			SPTablespace.Show(1, Nothing)
			' When gfTSStatus is true, execution goes on with whatever gsTSDADOS and gsTSINDEX
			' hold at that moment.
			If Not gfTSStatus Then
                ' This leaves before any statement runs and without passing through Saida, so it
                ' calls oProg.CR_Termina itself.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
			End If
        End If

        ' This fills the fragments used by every ALTER below. The arguments go in the order Aux1,
        ' Aux2, Aux4, Aux3, and each variable receives whatever is passed at its position. In this
        ' function sInc is used only where the column is still missing, and sAlt only
        ' where the column already exists. Every ALTER then appends sAP, the column list and
        ' sFP.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        ' Only indUGRPPS is tested. When it exists the other four columns of this statement are
        ' taken as present too, so a column added to this ALTER would not reach databases that
        ' already have indUGRPPS.
        If Not fSeJaExisteColuna("ESO_S1000_TAB_EMPREGADOR", "indUGRPPS") Then
            sProcesso = "Alterando ESO_S1000_TAB_EMPREGADOR"

            ' Each ALTER has the shape table name, then sInc or sAlt, then sAP, the column
            ' fragments and sFP. Nothing is put between the fragments, so any separator must come
            ' from what fTpDado returns.
            sSQL = "ALTER TABLE ESO_S1000_TAB_EMPREGADOR" & sInc & sAP
            ' Within each multi-column ALTER the fourth fTpDado argument is 3 for every column but
            ' the last, which gets 4. Single-column ALTERs pass 2. Keep that pattern when adding,
            ' removing or reordering columns.
            sSQL = sSQL & "indUGRPPS " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "esferaOP " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "poderOP " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "vrTetoRem " & fTpDado(TPDOUBLE, 0, False, 3)
            sSQL = sSQL & "prevComp " & fTpDado(TPCHAR, 1, False, 4)
            sSQL = sSQL & sFP
            ' Push 1 pairs with Case 1 in TrataExecSQL, which jumps to TrataAlter1. When the
            ' column already exists the If is skipped and control falls straight to the same
            ' label.
            PilhaRetorno.Push(1)
            GoTo TrataExecSQL
        End If
' TrataAlter1 is reached both by falling through and by the dispatch, so the code after it must
' not depend on whether step 1 ran.
TrataAlter1:

        'eSocial Dezembro/2019----------------------------------------------------------
        If fSeJaExisteColuna("RUBRICA_ESOCIAL_PROCESSOS", "rubESNroProcesso15INSS") Then
            sProcesso = "Alterando RUBRICA_ESOCIAL_PROCESSOS"
            ' Every statement in this run passes TPCHAR with length 50 and 2 as the last argument.
            ' The columns are the unnumbered and 1 to 15 INSS columns, then the unnumbered and 1
            ' to 9 IRRF, FGTS and SIND columns.
            sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
            sSQL = sSQL & "rubESNroProcessoINSS " & fTpDado(TPCHAR, 50, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(2)
            GoTo TrataExecSQL
        Else
            ' PulaAlter2 shares its place with TrataAlter47, so skipping lands exactly where the
            ' last step of the run would have returned.
            GoTo PulaAlter2
        End If
' TrataAlter2 through TrataAlter46 are reached only by the dispatch in TrataExecSQL, never by
' falling through, since each preceding block ends with GoTo TrataExecSQL.
TrataAlter2:
        ' sProcesso is not reassigned from here to the end of the run, so all 46 steps report as
        ' Alterando RUBRICA_ESOCIAL_PROCESSOS.
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso1INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(3)
        GoTo TrataExecSQL
TrataAlter3:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso2INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(4)
        GoTo TrataExecSQL
TrataAlter4:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso3INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(5)
        GoTo TrataExecSQL
TrataAlter5:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso4INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(6)
        GoTo TrataExecSQL
TrataAlter6:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso5INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(7)
        GoTo TrataExecSQL
TrataAlter7:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso6INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(8)
        GoTo TrataExecSQL
TrataAlter8:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso7INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(9)
        GoTo TrataExecSQL
TrataAlter9:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso8INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(10)
        GoTo TrataExecSQL
TrataAlter10:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso9INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(11)
        GoTo TrataExecSQL
TrataAlter11:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso10INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(12)
        GoTo TrataExecSQL
TrataAlter12:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso11INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(13)
        GoTo TrataExecSQL
TrataAlter13:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso12INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(14)
        GoTo TrataExecSQL
TrataAlter14:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso13INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(15)
        GoTo TrataExecSQL
TrataAlter15:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso14INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(16)
        GoTo TrataExecSQL
TrataAlter16:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso15INSS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(17)
        GoTo TrataExecSQL
' The IRRF columns begin here, steps 18 to 27. Each pushed number must stay one more than the
' previous step's and must match a Case in TrataExecSQL.
TrataAlter17:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcessoIRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(18)
        GoTo TrataExecSQL
TrataAlter18:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso1IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(19)
        GoTo TrataExecSQL
TrataAlter19:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso2IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(20)
        GoTo TrataExecSQL
TrataAlter20:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso3IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(21)
        GoTo TrataExecSQL
TrataAlter21:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso4IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(22)
        GoTo TrataExecSQL
TrataAlter22:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso5IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(23)
        GoTo TrataExecSQL
TrataAlter23:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso6IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(24)
        GoTo TrataExecSQL
TrataAlter24:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso7IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(25)
        GoTo TrataExecSQL
TrataAlter25:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso8IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(26)
        GoTo TrataExecSQL
TrataAlter26:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso9IRRF " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(27)
        GoTo TrataExecSQL
' The FGTS columns take steps 28 to 37 with the same template.
TrataAlter27:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcessoFGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(28)
        GoTo TrataExecSQL
TrataAlter28:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso1FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(29)
        GoTo TrataExecSQL
TrataAlter29:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso2FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(30)
        GoTo TrataExecSQL
TrataAlter30:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso3FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(31)
        GoTo TrataExecSQL
TrataAlter31:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso4FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(32)
        GoTo TrataExecSQL
TrataAlter32:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso5FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(33)
        GoTo TrataExecSQL
TrataAlter33:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso6FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(34)
        GoTo TrataExecSQL
TrataAlter34:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso7FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(35)
        GoTo TrataExecSQL
TrataAlter35:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso8FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(36)
        GoTo TrataExecSQL
TrataAlter36:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso9FGTS " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(37)
        GoTo TrataExecSQL
' The SIND columns take steps 38 to 47, the last group of the run.
TrataAlter37:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcessoSIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(38)
        GoTo TrataExecSQL
TrataAlter38:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso1SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(39)
        GoTo TrataExecSQL
TrataAlter39:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso2SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(40)
        GoTo TrataExecSQL
TrataAlter40:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso3SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(41)
        GoTo TrataExecSQL
TrataAlter41:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso4SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(42)
        GoTo TrataExecSQL
TrataAlter42:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso5SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(43)
        GoTo TrataExecSQL
TrataAlter43:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso6SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(44)
        GoTo TrataExecSQL
TrataAlter44:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso7SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(45)
        GoTo TrataExecSQL
TrataAlter45:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso8SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        PilhaRetorno.Push(46)
        GoTo TrataExecSQL
TrataAlter46:
        sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sAlt & sAP
        sSQL = sSQL & "rubESNroProcesso9SIND " & fTpDado(TPCHAR, 50, False, 2)
        sSQL = sSQL & sFP
        ' Step 47 returns to TrataAlter47, which is the same point PulaAlter2 marks, so both paths
        ' continue at the RUBRICA check.
        PilhaRetorno.Push(47)
        GoTo TrataExecSQL
PulaAlter2:
TrataAlter47:

        ' Only rubESCPRP is tested for all three RUBRICA columns, the same first-column guard as
        ' the ESO_S1000_TAB_EMPREGADOR step.
        If Not fSeJaExisteColuna("RUBRICA", "rubESCPRP") Then
            sProcesso = "Alterando RUBRICA"

            sSQL = "ALTER TABLE RUBRICA" & sInc & sAP
            sSQL = sSQL & "rubESCPRP " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESCPRPProc " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubEStetoRemun " & fTpDado(TPSMALLINT, 0, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(48)
            GoTo TrataExecSQL
        End If
TrataAlter48:

        ' A single ALTER adds thirty columns, a type, number and decision triple for the
        ' unnumbered and 1 to 9 RPPS processes. It is guarded only by the first of them.
        If Not fSeJaExisteColuna("RUBRICA_ESOCIAL_PROCESSOS", "rubESTipoProcessoRPPS") Then
            sProcesso = "Alterando RUBRICA_ESOCIAL_PROCESSOS"

            sSQL = "ALTER TABLE RUBRICA_ESOCIAL_PROCESSOS" & sInc & sAP
            sSQL = sSQL & "rubESTipoProcessoRPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcessoRPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcessoRPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso1RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso1RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso1RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso2RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso2RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso2RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso3RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso3RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso3RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso4RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso4RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso4RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso5RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso5RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso5RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso6RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso6RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso6RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso7RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso7RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso7RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso8RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso8RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso8RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESTipoProcesso9RPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "rubESNroProcesso9RPPS " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "rubESExtDecProcesso9RPPS " & fTpDado(TPSMALLINT, 0, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(49)
            GoTo TrataExecSQL
        End If
TrataAlter49:

        ' The tested column is the one being added, so this step runs at most once per database.
        If Not fSeJaExisteColuna("CES_CARGO", "CodCarreira") Then
            sProcesso = "Alterando CES_CARGO"

            sSQL = "ALTER TABLE CES_CARGO" & sInc & sAP
            sSQL = sSQL & "CodCarreira " & fTpDado(TPCHAR, 8, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(50)
            GoTo TrataExecSQL
        End If
TrataAlter50:

        ' Thirteen PESSOA_FIS_FUNC columns come in one statement under the pffESProcJudSPIRRF
        ' check, including two TPDATE columns.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESProcJudSPIRRF") Then
            sProcesso = "Alterando PESSOA_FIS_FUNC"

            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESProcJudSPIRRF " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pffESProcJudSPIRRFNro " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "pffESProcJudSPRPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pffESProcJudSPRPPSNro " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "pffESProcJudBNIRRF " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pffESProcJudBNIRRFNro " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "pffESProcJudBNRPPS " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pffESProcJudBNRPPSNro " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "pffESIdAbPerman " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pffESDtAbPerman " & fTpDado(TPDATE, 0, False, 3)
            sSQL = sSQL & "pffESIdCtrParcRem " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pffESDtCtrParcRem " & fTpDado(TPDATE, 0, False, 3)
            sSQL = sSQL & "pffESIdTetoRegGeral " & fTpDado(TPSMALLINT, 0, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(51)
            GoTo TrataExecSQL
        End If
TrataAlter51:

        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESIndCessao") Then
            sProcesso = "Alterando HIST_AFASTAMENTO"

            sSQL = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            sSQL = sSQL & "hafESIndCessao " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "hafESDescrSitExerc " & fTpDado(TPCHAR, 255, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(52)
            GoTo TrataExecSQL
        End If
TrataAlter52:

        ' pffESIdRemCrgCedente has its own step and its own check, so a database that already has
        ' the group above still receives this column.
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESIdRemCrgCedente") Then
            sProcesso = "Alterando PESSOA_FIS_FUNC"

            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESIdRemCrgCedente " & fTpDado(TPSMALLINT, 0, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(53)
            GoTo TrataExecSQL
        End If
TrataAlter53:

        ' The same first-column guard applies: pfiESDtIncFisMen is taken as present whenever
        ' pfiESIncFisMen is.
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiESIncFisMen") Then
            sProcesso = "Alterando PESSOA_FISICA"

            sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            sSQL = sSQL & "pfiESIncFisMen " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "pfiESDtIncFisMen " & fTpDado(TPDATE, 0, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(54)
            GoTo TrataExecSQL
        End If
TrataAlter54:

        'eSocial Extras-----------------------------------------------------------------
        If fSeJaExisteTabela("CAD_BENEF_PREVIDENCIA") Then
            If Not fSeJaExisteColuna("CAD_BENEF_PREVIDENCIA", "cbpMatrESocial") Then
                sSQL = "DROP TABLE CAD_BENEF_PREVIDENCIA"
                PilhaRetorno.Push(55)
                GoTo TrataExecSQL
            End If
        End If

TrataCreate55:

        ' This check is reached both after the drop and directly, and it is what joins the drop
        ' and the create into one sequence.
        If Not fSeJaExisteTabela("CAD_BENEF_PREVIDENCIA") Then
            sProcesso = "Criando CAD_BENEF_PREVIDENCIA"

            ' The statement begins with exactly the prefix TrataExecSQL searches for and has the
            ' table name before its first parenthesis. That is how sSetPermiteStrNula receives the
            ' name when mClasseBD is 0.
            sSQL = "CREATE " & mTableComplemento & " TABLE CAD_BENEF_PREVIDENCIA ("

            ' In every CREATE TABLE here the third fTpDado argument is True exactly for the
            ' columns named in the primary key. A column added to or removed from a key needs both
            ' places changed.
            sSQL = sSQL & "cbpCodPessoa " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "cbpNroSeqlBenef " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "cbpMatrESocial " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "cbpCnpjOrigem " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "cbpNroBenef " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "cbpTipoBenef " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "cbpDataInicio " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "cbpVlrBenef " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "cbpTpPlanRP " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpDescrSitOrigem " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "cbpIndDecJud " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpIndHomologTC " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpDtHomologTC " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "cbpNrAtoLegal " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "cbpTpPenMorte " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpPenMorteCpfInst " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "cbpPenMorteDtObito " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "cbpPenMorteAposentado " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpIndSuspensao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpMtvSuspensao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cbpDescrSuspensao " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "cbpDataAlteracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "cbpDataFim " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "cbpMotivoFim " & fTpDado(TPCHAR, 10, False, 0)
            ' The constraint follows the last column fragment directly, with no comma added by
            ' this code.
            sSQL = sSQL & "Constraint PK_CADBENEFPREV "
            sSQL = sSQL & "Primary Key(cbpCodPessoa, cbpNroSeqlBenef)"
            ' With mClasseBD 1 the text ends as Primary Key(...) USING INDEX TABLESPACE followed
            ' by gsTSINDEX, then ) TABLESPACE followed by gsTSDADOS. Otherwise only the closing
            ' parenthesis is appended. The parenthesis that closes the column list is therefore
            ' written in both branches.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(56)
            GoTo TrataExecSQL
        End If
' TrataCreate56 is also reached directly when CAD_BENEF_PREVIDENCIA already had cbpMatrESocial.
TrataCreate56:

        ' ESO_S1202_RMRPPS_REC_PLSAUOP is dropped whenever it exists, with no column test and no
        ' later re-creation, so it is absent after this pack.
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOP") Then
            sProcesso = "Removendo ESO_S1202_RMRPPS_REC_PLSAUOP"
            sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_PLSAUOP"
            PilhaRetorno.Push(57)
            GoTo TrataExecSQL
        End If
TrataCreate57:

        ' ESO_S1202_RMRPPS_REC_PLSAUOPDP gets the same unconditional drop.
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then
            sProcesso = "Removendo ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            PilhaRetorno.Push(58)
            GoTo TrataExecSQL
        End If
TrataCreate58:

        ' This is the same drop-and-rebuild test as for CAD_BENEF_PREVIDENCIA, keyed on dtAcConv.
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "dtAcConv") Then
                sSQL = "DROP TABLE ESO_S1202_RMRPPS_REC_PA"
                PilhaRetorno.Push(59)
                GoTo TrataExecSQL
            End If
        End If

TrataCreate59:
        ' If the table survived the check above it is left as is, and the Else jumps to
        ' TrataCreate61, skipping the index step.
        If Not fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            sProcesso = "Criando ESO_S1202_RMRPPS_REC_PA"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1202_RMRPPS_REC_PA ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, True, 0)
            sSQL = sSQL & "dtAcConv " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "tpAcConv " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "compAcConv " & fTpDado(TPCHAR, 7, False, 3)
            sSQL = sSQL & "DtEfAcConv " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "dsc " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "vrRec " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(TPCHAR, 3, False, 0)
            sSQL = sSQL & "dtPgto " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "MatrESocial " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "Constraint PK_S1202RCPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,  CodPessoa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' Push 60 returns to TrataCreate60, so IX1_S1202RRECPA is created only in a run that
            ' has just created the table.
            PilhaRetorno.Push(60)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate61
        End If

' TrataCreate60 is reached only by the dispatch after step 60, never by falling through, because
' the Else above jumps past it.
TrataCreate60:

        ' No existence check is made on the index itself, which is why it sits right after the
        ' create step. The index tablespace is appended only for mClasseBD 1.
        sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_S1202RRECPA"
        sSQL = sSQL & " ON ESO_S1202_RMRPPS_REC_PA(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        ' Step 61 returns to TrataCreate61, the same label the Else above jumps to.
        PilhaRetorno.Push(61)
        GoTo TrataExecSQL
TrataCreate61:

        ' No CREATE INDEX follows ESO_S1207_BEN_PREV_PROC_JUDIC. Its key has seven columns,
        ' including the tax type and process number.
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV_PROC_JUDIC") Then
            sProcesso = "Criando ESO_S1207_BEN_PREV_PROC_JUDIC"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV_PROC_JUDIC ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, True, 0)
            sSQL = sSQL & "ProcJudTpTrib " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "ProcJudNrProcJud " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "ProcJudCodSusp " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "Constraint PK_S1207PROCJUD "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ProcJudTpTrib, ProcJudNrProcJud)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(62)
            GoTo TrataExecSQL

        End If
TrataCreate62:

        ' This runs whenever tpBenef exists, so every run of the pack issues this statement again.
        ' Like the other statements on existing columns, it uses sAlt.
        If fSeJaExisteColuna("ESO_S1207_BEN_PREV_REC", "tpBenef") Then
            sProcesso = "Alterando ESO_S1207_BEN_PREV_REC"
            sSQL = "ALTER TABLE ESO_S1207_BEN_PREV_REC" & sAlt & sAP
            ' tpBenef is redefined as TPCHAR length 10, the same definition the tpBenef columns
            ' get in the tables created below.
            sSQL = sSQL & "tpBenef " & fTpDado(TPCHAR, 10, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(63)
            GoTo TrataExecSQL
        End If
TrataCreate63:

        ' This drop-and-rebuild is keyed on qtdRubr, the third table handled this way.
        If fSeJaExisteTabela("ESO_S1207_BEN_PREV_REC_ITENS") Then
            If Not fSeJaExisteColuna("ESO_S1207_BEN_PREV_REC_ITENS", "qtdRubr") Then
                sSQL = "DROP TABLE ESO_S1207_BEN_PREV_REC_ITENS"
                PilhaRetorno.Push(64)
                GoTo TrataExecSQL
            End If
        End If
TrataCreate64:

        ' After a drop this check fails, so the table is rebuilt with qtdRubr and the other value
        ' columns.
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV_REC_ITENS") Then
            sProcesso = "Criando ESO_S1207_BEN_PREV_REC_ITENS"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV_REC_ITENS ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, True, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(TPCHAR, 30, True, 0)
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "codRubr " & fTpDado(TPCHAR, 30, True, 0)
            sSQL = sSQL & "ideTabRubr " & fTpDado(TPCHAR, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "fatorRubr " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(TPDOUBLE, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1207RCIT "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideRecPgto, ideChaveLocal, CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(65)
            GoTo TrataExecSQL
        End If

TrataCreate65:

        ' ESO_S1207_BEN_PREV_REC_PA has no drop check. An existing table is kept whatever its
        ' columns, and the Else skips its index.
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV_REC_PA") Then
            sProcesso = "Criando ESO_S1207_BEN_PREV_REC_PA"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV_REC_PA ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, True, 0)
            sSQL = sSQL & "dtAcConv " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "tpAcConv " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "compAcConv " & fTpDado(TPCHAR, 7, False, 3)
            sSQL = sSQL & "DtEfAcConv " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "dsc " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "ideRecPgto " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "vrRec " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "tpBenef " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "nrBenef " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "dtPgto " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "MatrESocial " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "Constraint PK_S1207RCPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo,  CodPessoa)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(66)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate67
        End If

' TrataCreate66 is reached only after the table above was created in this run. It is the same
' pattern as TrataCreate60.
TrataCreate66:
        sSQL = "CREATE INDEX "
        sSQL = sSQL & "IX1_S1207RRECPA"
        sSQL = sSQL & " ON ESO_S1207_BEN_PREV_REC_PA(CodEmpresa, dtPgto)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        PilhaRetorno.Push(67)
        GoTo TrataExecSQL
TrataCreate67:

        ' Unlike the other S1207 tables, this one puts perRef inside the primary key, giving a
        ' ten-column key. No index follows.
        If Not fSeJaExisteTabela("ESO_S1207_BEN_PREV_REC_ITENS_P") Then
            sProcesso = "Criando ESO_S1207_BEN_PREV_REC_ITENS_P"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S1207_BEN_PREV_REC_ITENS_P ("
            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, True, 0)
            sSQL = sSQL & "ideChavePeriodo " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "perRef " & fTpDado(TPCHAR, 7, True, 0)
            sSQL = sSQL & "ideEstabLotTpInsc " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ideEstabLotNrInsc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "ideChaveLocal " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "codRubr " & fTpDado(TPCHAR, 30, True, 0)
            sSQL = sSQL & "ideTabRubr " & fTpDado(TPCHAR, 8, False, 0)
            sSQL = sSQL & "qtdRubr " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "fatorRubr " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "vrUnit " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "vrRubr " & fTpDado(TPDOUBLE, 0, False, 0)

            sSQL = sSQL & "Constraint PK_S1207RCITPA "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, cpfTrab, ideChavePeriodo, perRef,ideChaveLocal, CodPessoa,codRubr)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(68)
            GoTo TrataExecSQL
        End If

TrataCreate68:
        ' ESO_AFAST_CESSAO follows the create-then-index pattern, as do ESO_CAD_BENEFICIARIO,
        ' ESO_S2410, ESO_S2416 and ESO_S2420 below. A fresh table gets an index on IdEvento, and
        ' an existing one skips it through the Else.
        If Not fSeJaExisteTabela("ESO_AFAST_CESSAO") Then
            sProcesso = "Criando ESO_AFAST_CESSAO"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_AFAST_CESSAO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "DtOcorrencia " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "CodMotivo " & fTpDado(TPCHAR, 2, True, 0)
            sSQL = sSQL & "TpOcrAfast " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "DtGeracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(TPCHAR, 6, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "codCateg " & fTpDado(TPCHAR, 3, False, 0)
            sSQL = sSQL & "dtAfastamento " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "codMotAfastamento " & fTpDado(TPCHAR, 2, False, 0)
            sSQL = sSQL & "cnpjCessionario " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "infoOnus " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "indCessao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "dscSituacao " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "dtRetorno " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(TPCHAR, 50, False, 0)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(TPCHAR, 250, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_AFACESS "
            ' This key has eight columns and no Competencia, ending in DtOcorrencia, CodMotivo and
            ' TpOcrAfast, all declared with True above.
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, DtOcorrencia, CodMotivo, TpOcrAfast)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(69)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate70
        End If

TrataCreate69:
        sProcesso = "Criando Indice ID de ESO_AFAST_CESSAO"
        ' This step is reached only right after ESO_AFAST_CESSAO was created in the same run.
        sSQL = "CREATE INDEX IDX_S2231 ON ESO_AFAST_CESSAO(IdEvento)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        PilhaRetorno.Push(70)
        GoTo TrataExecSQL
TrataCreate70:

        ' The key is the five columns DataGeracao, HoraGeracao, CodEmpresa, NroFilial and
        ' chvIdentificacao. Personal and address data are all non-key columns.
        If Not fSeJaExisteTabela("ESO_CAD_BENEFICIARIO") Then
            sProcesso = "Criando ESO_CAD_BENEFICIARIO"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_BENEFICIARIO ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "DtInicioIntervGeracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "DtFinalIntervGeracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "DtGeracao " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(TPCHAR, 6, False, 0)
            sSQL = sSQL & "versao " & fTpDado(TPCHAR, 11, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "DtAlteracao " & fTpDado(TPDATE, 0, False, 0)

            sSQL = sSQL & "sexo " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "racaCor " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "estadoCivil " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "incFisMen " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "dtincFisMen " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "dtNascto " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "codMunicipioNascto " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "ufNascto " & fTpDado(TPCHAR, 2, False, 0)
            sSQL = sSQL & "paisNascto " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "paisNacionalidade " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "nomeMae " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "nomePai " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "tpLogradouroEndBR " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "descLogradouroEndBR " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "nrLogradouroEndBR " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "complementoEndBR " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "bairroEndBR " & fTpDado(TPCHAR, 60, False, 0)
            sSQL = sSQL & "cepEndBR " & fTpDado(TPCHAR, 8, False, 0)
            sSQL = sSQL & "codMunicipioEndBR " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "ufEndBR " & fTpDado(TPCHAR, 2, False, 0)
            sSQL = sSQL & "paisResidenciaEndExt " & fTpDado(TPCHAR, 05, False, 0)
            sSQL = sSQL & "descLogradouroEndExt " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "nrLogradouroEndExt " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "complementoEndExt " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "bairroEndExt " & fTpDado(TPCHAR, 60, False, 0)
            sSQL = sSQL & "nomeCidadeEndExt " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "codPostalEndExt " & fTpDado(TPCHAR, 20, False, 0)

            sSQL = sSQL & "nrReciboRetorno " & fTpDado(TPCHAR, 50, False, 0)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(TPCHAR, 250, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_CABNO "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(71)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate72
        End If

TrataCreate71:
        sProcesso = "Criando Indice ID de ESO_CAD_BENEFICIARIO"
        ' Like the other IdEvento indexes, IDX_CADBNF is built only for a table created in this
        ' run.
        sSQL = "CREATE INDEX IDX_CADBNF ON ESO_CAD_BENEFICIARIO(IdEvento)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        PilhaRetorno.Push(72)
        GoTo TrataExecSQL
TrataCreate72:

        ' ESO_CAD_BENEFICIARIO_DEP repeats the parent's five key columns and adds NroDependente.
        ' No foreign key is declared and no index follows.
        If Not fSeJaExisteTabela("ESO_CAD_BENEFICIARIO_DEP") Then
            sProcesso = "Criando ESO_CAD_BENEFICIARIO_DEP"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_CAD_BENEFICIARIO_DEP ("

            sSQL = sSQL & "DataGeracao " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "NroDependente " & fTpDado(TPSMALLINT, 0, True, 0)
            sSQL = sSQL & "tpDep " & fTpDado(TPCHAR, 2, False, 0)
            sSQL = sSQL & "nomeDep " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "dtNascto " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "cpfDep " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "sexoDep " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "depIRRF " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "incFisMen " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "depFinsPrev " & fTpDado(TPCHAR, 1, False, 0)

            sSQL = sSQL & "ChaveAlteracao " & fTpDado(TPCHAR, 250, False, 0)

            sSQL = sSQL & "Constraint PK_ESO_CABNODEP "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, NroFilial, ChvIdentificacao, NroDependente)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            PilhaRetorno.Push(73)
            GoTo TrataExecSQL

        End If
TrataCreate73:

        ' ESO_S2400_BENEF_PREVID is dropped whenever present and is not recreated.
        If fSeJaExisteTabela("ESO_S2400_BENEF_PREVID") Then
            sProcesso = "Removendo ESO_S2400_BENEF_PREVID"
            sSQL = "DROP TABLE ESO_S2400_BENEF_PREVID"
            PilhaRetorno.Push(74)
            GoTo TrataExecSQL
        End If

TrataCreate74:

        ' The three S24xx tables share the seven-column key DataGeracao, HoraGeracao, CodEmpresa,
        ' Competencia, chvIdentificacao, tpBenef, nrBenef. NroFilial is a non-key column here,
        ' unlike in ESO_AFAST_CESSAO.
        If Not fSeJaExisteTabela("ESO_S2410_BENEF_PREVID") Then
            sProcesso = "Criando ESO_S2410_BENEF_PREVID"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2410_BENEF_PREVID ("

            sSQL = sSQL & "DataGeracao  " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(TPCHAR, 6, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "cpfBenef " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "matrOrigem " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "cnpjOrigem " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "cadIni " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "nrBenef " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "dtBenef " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "tpBenef " & fTpDado(TPCHAR, 10, True, 0)
            sSQL = sSQL & "vrBenef " & fTpDado(TPDOUBLE, 0, False, 0)
            sSQL = sSQL & "tpPlanRP " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "dscSit " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "indDecJud " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "indHomologTC " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "tpPenMorte " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cpfInst " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "dtInst " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "indAposentado " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "dtHomol " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "nrAtoLegal " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(TPCHAR, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S2410BPR "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, tpBenef, nrBenef)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(75)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate76
        End If

TrataCreate75:
        sProcesso = "Criando Indice ID de ESO_S2410_BENEF_PREVID"
        ' IDX_S2410 is created only when the Push 75 path was taken, that is, right after the
        ' table was created.
        sSQL = "CREATE INDEX IDX_S2410 ON ESO_S2410_BENEF_PREVID(IdEvento)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        PilhaRetorno.Push(76)
        GoTo TrataExecSQL
TrataCreate76:

        ' ESO_S2416_BENEF_PREVID has the same key as ESO_S2410 and adds the suspension columns
        ' indSuspensao, mtvSuspensao and dscSuspensao.
        If Not fSeJaExisteTabela("ESO_S2416_BENEF_PREVID") Then
            sProcesso = "Criando ESO_S2416_BENEF_PREVID"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2416_BENEF_PREVID ("

            sSQL = sSQL & "DataGeracao  " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(TPCHAR, 6, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "cpfBenef " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nrBenef " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "dtBenef " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "tpBenef " & fTpDado(TPCHAR, 10, True, 0)
            sSQL = sSQL & "tpPlanRP " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "dscSit " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "indDecJud " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "indHomologTC " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "indSuspensao " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "tpPenMorte " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrAtoLegal " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "mtvSuspensao " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "dscSuspensao " & fTpDado(TPCHAR, 255, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(TPCHAR, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S2416BPR "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, tpBenef, nrBenef)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(77)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate78
        End If

TrataCreate77:
        sProcesso = "Criando Indice ID de ESO_S2416_BENEF_PREVID"
        sSQL = "CREATE INDEX IDX_S2416 ON ESO_S2416_BENEF_PREVID(IdEvento)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        PilhaRetorno.Push(78)
        GoTo TrataExecSQL
TrataCreate78:

        ' ESO_S2420_BENEF_PREVID keeps the shared key and adds mtvTermino among its non-key
        ' columns.
        If Not fSeJaExisteTabela("ESO_S2420_BENEF_PREVID") Then
            sProcesso = "Criando ESO_S2420_BENEF_PREVID"

            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2420_BENEF_PREVID ("

            sSQL = sSQL & "DataGeracao  " & fTpDado(TPDATE, 0, True, 0)
            sSQL = sSQL & "HoraGeracao " & fTpDado(TPCHAR, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(TPCHAR, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(TPINTEGER, 0, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(TPINTEGER, 0, False, 0)
            sSQL = sSQL & "chvIdentificacao " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(TPCHAR, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(TPCHAR, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(TPCHAR, 6, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(TPCHAR, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(TPSMALLINT, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(TPCHAR, 80, False, 0)
            sSQL = sSQL & "cpfBenef " & fTpDado(TPCHAR, 20, False, 0)
            sSQL = sSQL & "nrBenef " & fTpDado(TPCHAR, 50, True, 0)
            sSQL = sSQL & "dtBenef " & fTpDado(TPDATE, 0, False, 0)
            sSQL = sSQL & "tpBenef " & fTpDado(TPCHAR, 10, True, 0)
            sSQL = sSQL & "mtvTermino " & fTpDado(TPCHAR, 10, False, 0)
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(TPCHAR, 50, False, 0)

            sSQL = sSQL & "Constraint PK_S2420BPR "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, tpBenef, nrBenef)"
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            PilhaRetorno.Push(79)
            GoTo TrataExecSQL
        Else
            GoTo TrataCreate80
        End If

TrataCreate79:
        sProcesso = "Criando Indice ID de ESO_S2420_BENEF_PREVID"
        sSQL = "CREATE INDEX IDX_S2420 ON ESO_S2420_BENEF_PREVID(IdEvento)"
        If mClasseBD = 1 Then
            sSQL = sSQL & " TABLESPACE " & gsTSINDEX
        End If

        PilhaRetorno.Push(80)
        GoTo TrataExecSQL
TrataCreate80:

        ' Unlike the other add-column checks, this one tests the last column, extDecisaoCPRP16.
        ' The statement adds fifty columns: codIncCPRP, tetoRemun and sixteen type, number and
        ' decision triples.
        If Not fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "extDecisaoCPRP16") Then
            sProcesso = "Alterando ESO_S1010_TAB_RUBRICA"
            sSQL = "ALTER TABLE ESO_S1010_TAB_RUBRICA" & sInc & sAP
            sSQL = sSQL & "codIncCPRP " & fTpDado(TPCHAR, 2, False, 3)
            sSQL = sSQL & "tetoRemun " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "tpProcessoCPRP1 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP1 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP1 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP2 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP2 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP2 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP3 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP3 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP3 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP4 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP4 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP4 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP5 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP5 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP5 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP6 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP6 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP6 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP7 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP7 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP7 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP8 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP8 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP8 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP9 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP9 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP9 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP10 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP10 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP10 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP11 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP11 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP11 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP12 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP12 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP12 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP13 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP13 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP13 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP14 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP14 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP14 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP15 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP15 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP15 " & fTpDado(TPSMALLINT, 0, False, 3)
            sSQL = sSQL & "tpProcessoCPRP16 " & fTpDado(TPCHAR, 1, False, 3)
            sSQL = sSQL & "nrProcessoCPRP16 " & fTpDado(TPCHAR, 50, False, 3)
            sSQL = sSQL & "extDecisaoCPRP16 " & fTpDado(TPSMALLINT, 0, False, 4)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(81)
            GoTo TrataExecSQL
        End If
TrataCreate81:

        ' Single-column add of codCarreira with length 30. The tested column is the added one.
        If Not fSeJaExisteColuna("ESO_S1030_TAB_CARGO", "codCarreira") Then
            sProcesso = "Alterando ESO_S1030_TAB_CARGO"
            sSQL = "ALTER TABLE ESO_S1030_TAB_CARGO" & sInc & sAP
            sSQL = sSQL & "codCarreira " & fTpDado(TPCHAR, 30, False, 2)
            sSQL = sSQL & sFP
            PilhaRetorno.Push(82)
            GoTo TrataExecSQL
        End If
TrataCreate82:

        ' The DELETE always runs, so the INSERT that follows leaves a single row for Versao 7770
        ' and service 803 however many times the pack has run.
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 803"
        PilhaRetorno.Push(83)
        GoTo TrataExecSQL

TrataDelete83:

        'Controle---------------------------------------------------------
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        sSQL = sSQL & "'7770'"
        sSQL = sSQL & "," & "803"
        ' Today is formatted as dd/mm/yyyy and passed with mClasseBD to oLib.CR_fFormatDataEdit.
        ' Its result is placed in the VALUES list as it stands, so it must already be a complete
        ' date expression for that database.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"
        ' Step 84 returns to TrataInsert84, the only path to the success result.
        PilhaRetorno.Push(84)
        GoTo TrataExecSQL
TrataInsert84:

        ' This is reached only after step 84, so an empty result means every step was attempted,
        ' including any the user chose to continue past.
        fSvcPack803 = ""
' Saida is shared by the success path and the stop branch of TrataErro, and both close the window
' here.
Saida:
        oProg.CR_Termina()
        Exit Function

' TrataErro is entered for any runtime error in the function, including the Err.Raise in
' TrataExecSQL.
TrataErro:
        ' For example, an error from a step labelled Criando ESO_AFAST_CESSAO gives the number and
        ' description in the form (n)-description, then a Processo line with that label, then the
        ' full statement in sSQL.
        sErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & sProcesso & vbCrLf & sSQL

        ' Yes resumes at the statement after the one that failed. When that was mHdlADO.Execute,
        ' the run carries on with the mClasseBD check, counts the step and pops PilhaRetorno, so
        ' the sequence moves to the next step as if the statement had succeeded.
        If MsgBox6(sErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If

        ' No stores the message as the result and resumes at Saida, which closes the progress
        ' window before returning.
        fSvcPack803 = sErro
        Resume Saida
TrataExecSQL:

        ' AtualizaPostgres receives the statement first, then mHdlADO.Execute runs sSQL on the
        ' connection. Both calls use the same variable.
        AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        ' This runs only when mClasseBD is 0 and the statement is a CREATE TABLE built in this
        ' function. Those statements begin with the searched text, so iPosIni is 1 on a match. The
        ' text between the end of that prefix and the first "(" is trimmed and passed to
        ' sSetPermiteStrNula. ALTER, DROP, DELETE and INSERT statements never reach that call.
        If mClasseBD = 0 Then
            iPosIni = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosIni <> 0 Then
                iPos = InStr(sSQL, "(")
                ' Example: if the searched prefix is 20 characters and the first ( is at position
                ' 47, Mid starts at 21 and takes 47 - 1 - 20 = 26 characters, the text up to the
                ' parenthesis. Trim then strips the spaces around the table name. CREATE INDEX
                ' statements carry INDEX instead of TABLE and never match.
                sNomeTabela = Trim(Mid(sSQL, iPosIni + Len("CREATE " & mTableComplemento & " TABLE"), iPos - iPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' The count is taken after the execute, so a step counts once whether it succeeded or its
        ' failure was continued past. Skipped steps never reach here.
        iCont = iCont + 1

        ' iPosIni's earlier value is no longer needed at this point, so the progress return
        ' overwrites it.
        iPosIni = oProg.CR_SetProgresso(sProcesso, dProgresso * iCont)

        ' DoEvents6 follows each CR_SetProgresso call, as it does for the first position at the
        ' start.
        DoEvents6()

        ' Every GoTo TrataExecSQL is preceded by a Push, so a number is waiting here. An empty
        ' stack instead raises error 3, which TrataErro reports.
        If PilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        ' Pop takes the step number, and each Case jumps to the label with the same number:
        ' TrataAlter for 1 to 54, TrataCreate for 55 to 82, then TrataDelete83 and TrataInsert84.
        ' Adding a step means a new pushed number, a matching label and Case, renumbering every
        ' later step, and changing 84 in dProgresso.
        Select Case PilhaRetorno.Pop
            Case 1
                GoTo TrataAlter1
            Case 2
                GoTo TrataAlter2
            Case 3
                GoTo TrataAlter3
            Case 4
                GoTo TrataAlter4
            Case 5
                GoTo TrataAlter5
            Case 6
                GoTo TrataAlter6
            Case 7
                GoTo TrataAlter7
            Case 8
                GoTo TrataAlter8
            Case 9
                GoTo TrataAlter9
            Case 10
                GoTo TrataAlter10
            Case 11
                GoTo TrataAlter11
            Case 12
                GoTo TrataAlter12
            Case 13
                GoTo TrataAlter13
            Case 14
                GoTo TrataAlter14
            Case 15
                GoTo TrataAlter15
            Case 16
                GoTo TrataAlter16
            Case 17
                GoTo TrataAlter17
            Case 18
                GoTo TrataAlter18
            Case 19
                GoTo TrataAlter19
            Case 20
                GoTo TrataAlter20
            Case 21
                GoTo TrataAlter21
            Case 22
                GoTo TrataAlter22
            Case 23
                GoTo TrataAlter23
            Case 24
                GoTo TrataAlter24
            Case 25
                GoTo TrataAlter25
            Case 26
                GoTo TrataAlter26
            Case 27
                GoTo TrataAlter27
            Case 28
                GoTo TrataAlter28
            Case 29
                GoTo TrataAlter29
            Case 30
                GoTo TrataAlter30
            Case 31
                GoTo TrataAlter31
            Case 32
                GoTo TrataAlter32
            Case 33
                GoTo TrataAlter33
            Case 34
                GoTo TrataAlter34
            Case 35
                GoTo TrataAlter35
            Case 36
                GoTo TrataAlter36
            Case 37
                GoTo TrataAlter37
            Case 38
                GoTo TrataAlter38
            Case 39
                GoTo TrataAlter39
            Case 40
                GoTo TrataAlter40
            Case 41
                GoTo TrataAlter41
            Case 42
                GoTo TrataAlter42
            Case 43
                GoTo TrataAlter43
            Case 44
                GoTo TrataAlter44
            Case 45
                GoTo TrataAlter45
            Case 46
                GoTo TrataAlter46
            Case 47
                GoTo TrataAlter47
            Case 48
                GoTo TrataAlter48
            Case 49
                GoTo TrataAlter49
            Case 50
                GoTo TrataAlter50
            Case 51
                GoTo TrataAlter51
            Case 52
                GoTo TrataAlter52
            Case 53
                GoTo TrataAlter53
            Case 54
                GoTo TrataAlter54
            Case 55
                GoTo TrataCreate55
            Case 56
                GoTo TrataCreate56
            Case 57
                GoTo TrataCreate57
            Case 58
                GoTo TrataCreate58
            Case 59
                GoTo TrataCreate59
            Case 60
                GoTo TrataCreate60
            Case 61
                GoTo TrataCreate61
            Case 62
                GoTo TrataCreate62
            Case 63
                GoTo TrataCreate63
            Case 64
                GoTo TrataCreate64
            Case 65
                GoTo TrataCreate65
            Case 66
                GoTo TrataCreate66
            Case 67
                GoTo TrataCreate67
            Case 68
                GoTo TrataCreate68
            Case 69
                GoTo TrataCreate69
            Case 70
                GoTo TrataCreate70
            Case 71
                GoTo TrataCreate71
            Case 72
                GoTo TrataCreate72
            Case 73
                GoTo TrataCreate73
            Case 74
                GoTo TrataCreate74
            Case 75
                GoTo TrataCreate75
            Case 76
                GoTo TrataCreate76
            Case 77
                GoTo TrataCreate77
            Case 78
                GoTo TrataCreate78
            Case 79
                GoTo TrataCreate79
            Case 80
                GoTo TrataCreate80
            Case 81
                GoTo TrataCreate81
            Case 82
                GoTo TrataCreate82
            Case 83
                GoTo TrataDelete83
            Case 84
                GoTo TrataInsert84
            Case Else
                Return fSvcPack803
        End Select

    End Function

	
End Module
