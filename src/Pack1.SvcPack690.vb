' Empties a fixed list of 76 database tables with one DELETE FROM per table, skipping any table
' that does not exist, while driving a progress window. It returns an empty string on success, or
' a message when the run stops. Each table block sets the step label and SQL text, pushes its own
' number on a stack and jumps to the shared Prox_9000 block. Prox_9000 runs the statement,
' advances progress, pops the number and jumps back to the label right after that block. Errors
' from any step land in err_handler, where the user chooses to continue or stop.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VB = Microsoft.VisualBasic
Partial Module Pack1
	
	
    ''' <summary>
    ''' The result has three forms. It is an empty string when the run reaches L_00076. It is
    ''' "Tablespaces não informadas!" when the tablespace dialog ends without gfTSStatus set. It is
    ''' the formatted error text when the user answers No in err_handler. CR_Termina is called on
    ''' each of these three exits, either directly or through Finaliza.
    ''' </summary>
    Public Function fSvcPack690() As String
        ' This return stack emulates GoSub. Each table block pushes its own number (1 to 76) just
        ' before jumping to Prox_9000, and Prox_9000 pops it to choose the label to resume at. In
        ' the normal flow a push is followed by exactly one pop before the next push, so the stack
        ' holds at most one entry.
        Dim lPilhaRetorno As New System.Collections.Generic.Stack(Of Integer)
        ' From here on, any runtime error jumps to err_handler, including a failed Execute and the
        ' guard raise in Prox_9000. At that point sProcesso and sSQL still describe the step that
        ' failed, so the message can name it.
        On Error GoTo err_handler
        Dim sSQL As String = ""
        ' These are character positions used by the Access branch of Prox_9000 to cut a table name
        ' out of a CREATE statement. Being Short, they hold values only up to 32767; assigning a
        ' larger InStr result raises an overflow error, which goes to err_handler.
        Dim iIniTable, iFimTable As Short
        Dim sProcesso As String = ""
        Dim sDSC_TAB As String = ""
        Dim sErro As String = ""
        ' This counts the statements that reached Prox_9000. Tables that do not exist are skipped
        ' without going there, so the count can finish below 76.
        Dim iID_Atual As Short
        ' This is the progress share per table: 100 / 76 ≈ 1.3158. The k-th executed statement
        ' moves the bar to k × 1.3158; for example, the 38th lands exactly on 50.
        Dim fPerc As Double
        'Variaveis de carga
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""


        ' These flags on the shared progress object are set to False for the whole run, and
        ' nothing in this function sets them back.
        CRRotinas.oProg.CR_iAtivaGlobal = False
        CRRotinas.oProg.CR_iPermiteInterromper = False

        CRRotinas.oProg.CR_iTituloJanela = "Atualização 690"
        CRRotinas.oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        'Inicaliza variaveis de progressao
        fPerc = 100 / 76
        ' The counter starts at zero, and only Prox_9000 increments it, once per statement it
        ' runs.
        iID_Atual = 0

        'Coloca Progressao
        CRRotinas.oProg.CR_SetProgresso("Verificação", fPerc * 1)
        ' The opening Verificação step shows fPerc × 1 ≈ 1.32. The first executed DELETE reports
        ' the same value, so the bar does not visibly move until the second statement.
        DoEvents6()

        ' The tablespace dialog is shown only when mClasseBD is 1 and gsTSDADOS or gsTSINDEX is
        ' still empty. With both names set, or with any other mClasseBD, the code goes straight to
        ' the tables. And/Or here evaluate both sides, so every comparison is made.
        If CRRotinas.mClasseBD = 1 And (CRRotinas.gsTSDADOS = "" Or CRRotinas.gsTSINDEX = "") Then
            sProcesso = "Solicitação Tablespaces"
            ' Showing SPTablespace with style 1 makes it modal, so execution waits here until the
            ' form closes. Its outcome is read back only through CRRotinas.gfTSStatus.
            SPTablespace.Show(1, Nothing)
            ' If the dialog did not set gfTSStatus, the update ends before any table is touched.
            ' CR_Termina is called here directly because this exit does not pass through Finaliza.
            If Not CRRotinas.gfTSStatus Then
                fSvcPack690 = "Tablespaces não informadas!"
                CRRotinas.oProg.CR_Termina()
                Exit Function
            End If
        End If

        Call CRRotinas.InicializaVariaveis(sAlt, sInc, sAP, sFP)


        ' Every table block follows the same shape: check that the table exists, set sProcesso and
        ' sSQL, push the block's number, then jump to Prox_9000. A missing table is skipped
        ' silently, with no push, no statement and no progress step, and control falls through to
        ' the next label.
        If CRRotinas.fSeJaExisteTabela("ESO_CAD_TRABALHADOR") Then

            sProcesso = "Removendo registros de ESO_CAD_TRABALHADOR"
            sSQL = "DELETE FROM ESO_CAD_TRABALHADOR"
            ' The number pushed here must match the Case in Prox_9000 that jumps to L_0001, the
            ' label right after this block. A mismatched number would resume at a different block,
            ' which would repeat some deletions or skip others.
            lPilhaRetorno.Push(1)
            ' sSQL and sProcesso must both be set before this jump. Prox_9000 executes sSQL, and
            ' err_handler reports both values if anything fails.
            GoTo Prox_9000

        End If
' This is the return point for block 1. It is reached either after Prox_9000 pops 1, or by falling
' through when ESO_CAD_TRABALHADOR does not exist.
L_0001:

        If CRRotinas.fSeJaExisteTabela("ESO_CAD_TRABALHADOR_DEP") Then


            sProcesso = "Removendo registros de ESO_CAD_TRABALHADOR_DEP"
            sSQL = "DELETE FROM ESO_CAD_TRABALHADOR_DEP"
            lPilhaRetorno.Push(2)
            GoTo Prox_9000

        End If
L_0002:

        If CRRotinas.fSeJaExisteTabela("ESO_ACID_TRABALHO") Then


            sProcesso = "Removendo registros de ESO_ACID_TRABALHO"
            sSQL = "DELETE FROM ESO_ACID_TRABALHO"
            lPilhaRetorno.Push(3)
            GoTo Prox_9000

        End If
L_0003:

        If CRRotinas.fSeJaExisteTabela("ESO_ACID_TRAB_PART_ATINGIDA") Then


            sProcesso = "Removendo registros de ESO_ACID_TRAB_PART_ATINGIDA"
            sSQL = "DELETE FROM ESO_ACID_TRAB_PART_ATINGIDA"
            lPilhaRetorno.Push(4)
            GoTo Prox_9000

        End If
L_0004:

        If CRRotinas.fSeJaExisteTabela("ESO_ACID_TRAB_AG_CAUSADOR") Then


            sProcesso = "Removendo registros de ESO_ACID_TRAB_AG_CAUSADOR"
            sSQL = "DELETE FROM ESO_ACID_TRAB_AG_CAUSADOR"
            lPilhaRetorno.Push(5)
            GoTo Prox_9000

        End If
L_0005:

        If CRRotinas.fSeJaExisteTabela("ESO_AVISO_PREVIO") Then


            sProcesso = "Removendo registros de ESO_AVISO_PREVIO"
            sSQL = "DELETE FROM ESO_AVISO_PREVIO"
            lPilhaRetorno.Push(6)
            GoTo Prox_9000

        End If
L_0006:

        If CRRotinas.fSeJaExisteTabela("ESO_AFAST_TEMPORARIO") Then


            sProcesso = "Removendo registros de ESO_AFAST_TEMPORARIO"
            sSQL = "DELETE FROM ESO_AFAST_TEMPORARIO"
            lPilhaRetorno.Push(7)
            GoTo Prox_9000

        End If
L_0007:

        If CRRotinas.fSeJaExisteTabela("ESO_REINTEGRACAO") Then


            sProcesso = "Removendo registros de ESO_REINTEGRACAO"
            sSQL = "DELETE FROM ESO_REINTEGRACAO"
            lPilhaRetorno.Push(8)
            GoTo Prox_9000

        End If
L_0008:

        If CRRotinas.fSeJaExisteTabela("ESO_EVENTO_CONTROLE") Then


            sProcesso = "Removendo registros de ESO_EVENTO_CONTROLE"
            sSQL = "DELETE FROM ESO_EVENTO_CONTROLE"
            lPilhaRetorno.Push(9)
            GoTo Prox_9000

        End If
L_0009:

        If CRRotinas.fSeJaExisteTabela("ESO_EXCLUSAO_EVENTOS") Then


            sProcesso = "Removendo registros de ESO_EXCLUSAO_EVENTOS"
            sSQL = "DELETE FROM ESO_EXCLUSAO_EVENTOS"
            lPilhaRetorno.Push(10)
            GoTo Prox_9000

        End If
' From 10 on, the labels carry an extra zero (L_00010 rather than L_0010). The Select Case in
' Prox_9000 names these exact labels, so a new block must follow the same pattern in both places.
L_00010:

        If CRRotinas.fSeJaExisteTabela("ESO_MONIT_SAU_TRAB") Then


            sProcesso = "Removendo registros de ESO_MONIT_SAU_TRAB"
            sSQL = "DELETE FROM ESO_MONIT_SAU_TRAB"
            lPilhaRetorno.Push(11)
            GoTo Prox_9000

        End If
L_00011:

        If CRRotinas.fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_MONITBIO") Then


            sProcesso = "Removendo registros de ESO_MONIT_SAU_TRAB_MONITBIO"
            sSQL = "DELETE FROM ESO_MONIT_SAU_TRAB_MONITBIO"
            lPilhaRetorno.Push(12)
            GoTo Prox_9000

        End If
L_00012:

        If CRRotinas.fSeJaExisteTabela("ESO_MONIT_SAU_TRAB_EXAMES") Then


            sProcesso = "Removendo registros de ESO_MONIT_SAU_TRAB_EXAMES"
            sSQL = "DELETE FROM ESO_MONIT_SAU_TRAB_EXAMES"
            lPilhaRetorno.Push(13)
            GoTo Prox_9000

        End If
L_00013:

        If CRRotinas.fSeJaExisteTabela("ESO_COND_AMB_TRAB") Then


            sProcesso = "Removendo registros de ESO_COND_AMB_TRAB"
            sSQL = "DELETE FROM ESO_COND_AMB_TRAB"
            lPilhaRetorno.Push(14)
            GoTo Prox_9000

        End If
L_00014:

        If CRRotinas.fSeJaExisteTabela("ESO_COND_AMB_TRAB_RISCO") Then


            sProcesso = "Removendo registros de ESO_COND_AMB_TRAB_RISCO"
            sSQL = "DELETE FROM ESO_COND_AMB_TRAB_RISCO"
            lPilhaRetorno.Push(15)
            GoTo Prox_9000

        End If
L_00015:

        If CRRotinas.fSeJaExisteTabela("ESO_COND_AMB_TRAB_EPI") Then


            sProcesso = "Removendo registros de ESO_COND_AMB_TRAB_EPI"
            sSQL = "DELETE FROM ESO_COND_AMB_TRAB_EPI"
            lPilhaRetorno.Push(16)
            GoTo Prox_9000

        End If
L_00016:

        If CRRotinas.fSeJaExisteTabela("ESO_COND_AMB_TRAB_ATIV") Then


            sProcesso = "Removendo registros de ESO_COND_AMB_TRAB_ATIV"
            sSQL = "DELETE FROM ESO_COND_AMB_TRAB_ATIV"
            lPilhaRetorno.Push(17)
            GoTo Prox_9000

        End If
L_00017:
        If CRRotinas.fSeJaExisteTabela("ESO_COND_APOS_RISCO") Then


            sProcesso = "Removendo registros de ESO_COND_APOS_RISCO"
            sSQL = "DELETE FROM ESO_COND_APOS_RISCO"
            lPilhaRetorno.Push(18)
            GoTo Prox_9000

        End If
L_00018:
        If CRRotinas.fSeJaExisteTabela("ESO_COND_INS_PER_APOS") Then


            sProcesso = "Removendo registros de ESO_COND_INS_PER_APOS"
            sSQL = "DELETE FROM ESO_COND_INS_PER_APOS"
            lPilhaRetorno.Push(19)
            GoTo Prox_9000

        End If
L_00019:
        If CRRotinas.fSeJaExisteTabela("ESO_COND_INS_PER_RISCO") Then


            sProcesso = "Removendo registros de ESO_COND_INS_PER_RISCO"
            sSQL = "DELETE FROM ESO_COND_INS_PER_RISCO"
            lPilhaRetorno.Push(20)
            GoTo Prox_9000

        End If
L_00020:

        ' The numbering continues without gaps across all 76 blocks, here at 21. A skipped or
        ' repeated number would leave a label unreachable through the Select Case, or send two
        ' blocks back to the same place.
        If CRRotinas.fSeJaExisteTabela("ESO_S1000_TAB_EMPREGADOR") Then


            sProcesso = "Removendo registros de ESO_S1000_TAB_EMPREGADOR"
            sSQL = "DELETE FROM ESO_S1000_TAB_EMPREGADOR"
            lPilhaRetorno.Push(21)
            GoTo Prox_9000

        End If
L_00021:

        If CRRotinas.fSeJaExisteTabela("ESO_S1000_TAB_EMPR_ALIQENT") Then


            sProcesso = "Removendo registros de ESO_S1000_TAB_EMPR_ALIQENT"
            sSQL = "DELETE FROM ESO_S1000_TAB_EMPR_ALIQENT"
            lPilhaRetorno.Push(22)
            GoTo Prox_9000

        End If
L_00022:

        If CRRotinas.fSeJaExisteTabela("ESO_S1000_TAB_EMPR_LIMENT") Then


            sProcesso = "Removendo registros de ESO_S1000_TAB_EMPR_LIMENT"
            sSQL = "DELETE FROM ESO_S1000_TAB_EMPR_LIMENT"
            lPilhaRetorno.Push(23)
            GoTo Prox_9000

        End If
L_00023:

        If CRRotinas.fSeJaExisteTabela("ESO_S1000_TAB_EMPR_SHOUSE") Then


            sProcesso = "Removendo registros de ESO_S1000_TAB_EMPR_SHOUSE"
            sSQL = "DELETE FROM ESO_S1000_TAB_EMPR_SHOUSE"
            lPilhaRetorno.Push(24)
            GoTo Prox_9000

        End If
L_00024:

        If CRRotinas.fSeJaExisteTabela("ESO_S1005_TAB_ESTABELECIMENTO") Then


            sProcesso = "Removendo registros de ESO_S1005_TAB_ESTABELECIMENTO"
            sSQL = "DELETE FROM ESO_S1005_TAB_ESTABELECIMENTO"
            lPilhaRetorno.Push(25)
            GoTo Prox_9000

        End If
L_00025:

        If CRRotinas.fSeJaExisteTabela("ESO_S1010_TAB_RUBRICA") Then


            sProcesso = "Removendo registros de ESO_S1010_TAB_RUBRICA"
            sSQL = "DELETE FROM ESO_S1010_TAB_RUBRICA"
            lPilhaRetorno.Push(26)
            GoTo Prox_9000

        End If
L_00026:

        If CRRotinas.fSeJaExisteTabela("ESO_S1020_TAB_LOTACAO") Then


            sProcesso = "Removendo registros de ESO_S1020_TAB_LOTACAO"
            sSQL = "DELETE FROM ESO_S1020_TAB_LOTACAO"
            lPilhaRetorno.Push(27)
            GoTo Prox_9000

        End If
L_00027:
        If CRRotinas.fSeJaExisteTabela("ESO_S1030_TAB_CARGO") Then


            sProcesso = "Removendo registros de ESO_S1030_TAB_CARGO"
            sSQL = "DELETE FROM ESO_S1030_TAB_CARGO"
            lPilhaRetorno.Push(28)
            GoTo Prox_9000

        End If
L_00028:
        If CRRotinas.fSeJaExisteTabela("ESO_S1040_TAB_FUNCAOCC") Then


            sProcesso = "Removendo registros de ESO_S1040_TAB_FUNCAOCC"
            sSQL = "DELETE FROM ESO_S1040_TAB_FUNCAOCC"
            lPilhaRetorno.Push(29)
            GoTo Prox_9000

        End If
L_00029:
        If CRRotinas.fSeJaExisteTabela("ESO_S1050_TAB_HORARIO") Then


            sProcesso = "Removendo registros de ESO_S1050_TAB_HORARIO"
            sSQL = "DELETE FROM ESO_S1050_TAB_HORARIO"
            lPilhaRetorno.Push(30)
            GoTo Prox_9000

        End If
L_00030:
        If CRRotinas.fSeJaExisteTabela("ESO_S1060_TAB_AMB_TRABALHO") Then


            sProcesso = "Removendo registros de ESO_S1060_TAB_AMB_TRABALHO"
            sSQL = "DELETE FROM ESO_S1060_TAB_AMB_TRABALHO"
            lPilhaRetorno.Push(31)
            GoTo Prox_9000

        End If
L_00031:

        If CRRotinas.fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then


            sProcesso = "Removendo registros de ESO_S1070_TAB_PROCESSO"
            sSQL = "DELETE FROM ESO_S1070_TAB_PROCESSO"
            lPilhaRetorno.Push(32)
            GoTo Prox_9000

        End If
L_00032:
        If CRRotinas.fSeJaExisteTabela("ESO_S1080_TAB_OPERPORTUARIO") Then


            sProcesso = "Removendo registros de ESO_S1080_TAB_OPERPORTUARIO"
            sSQL = "DELETE FROM ESO_S1080_TAB_OPERPORTUARIO"
            lPilhaRetorno.Push(33)
            GoTo Prox_9000

        End If

L_00033:
        ' Blocks run in this listed order regardless of how earlier ones ended. When the user
        ' continues past a failed DELETE, control still returns here through the same pop.
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN"
            sSQL = "DELETE FROM ESO_S1200_REMUN"
            lPilhaRetorno.Push(34)
            GoTo Prox_9000

        End If
L_00034:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_OUTR_REM_MV") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_OUTR_REM_MV"
            sSQL = "DELETE FROM ESO_S1200_REMUN_OUTR_REM_MV"
            lPilhaRetorno.Push(35)
            GoTo Prox_9000

        End If
L_00035:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_PROC_JUDICIAL") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_PROC_JUDICIAL"
            sSQL = "DELETE FROM ESO_S1200_REMUN_PROC_JUDICIAL"
            lPilhaRetorno.Push(36)
            GoTo Prox_9000

        End If
L_00036:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC"
            lPilhaRetorno.Push(37)
            GoTo Prox_9000

        End If
L_00037:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_ITENS"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_ITENS"
            lPilhaRetorno.Push(38)
            GoTo Prox_9000

        End If
L_00038:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOP") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_PLSAUOP"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_PLSAUOP"
            lPilhaRetorno.Push(39)
            GoTo Prox_9000

        End If
L_00039:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_PLSAUOPDP") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_PLSAUOPDP"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_PLSAUOPDP"
            lPilhaRetorno.Push(40)
            GoTo Prox_9000

        End If
L_00040:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_PENSAO") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_PENSAO"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_PENSAO"
            lPilhaRetorno.Push(41)
            GoTo Prox_9000

        End If
L_00041:

        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_PA") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_PA"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_PA"
            lPilhaRetorno.Push(42)
            GoTo Prox_9000

        End If
L_00042:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_ITENS_PA") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_ITENS_PA"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_ITENS_PA"
            lPilhaRetorno.Push(43)
            GoTo Prox_9000
        End If

L_00043:
        If CRRotinas.fSeJaExisteTabela("ESO_S1200_REMUN_REC_PENSAO_PA") Then


            sProcesso = "Removendo registros de ESO_S1200_REMUN_REC_PENSAO_PA"
            sSQL = "DELETE FROM ESO_S1200_REMUN_REC_PENSAO_PA"
            lPilhaRetorno.Push(44)
            GoTo Prox_9000

        End If
L_00044:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS"
            lPilhaRetorno.Push(45)
            GoTo Prox_9000

        End If
L_00045:

        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_PROC_JUDICIAL") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_PROC_JUDICIAL"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_PROC_JUDICIAL"
            lPilhaRetorno.Push(46)
            GoTo Prox_9000

        End If
L_00046:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC"
            lPilhaRetorno.Push(47)
            GoTo Prox_9000

        End If
L_00047:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_ITENS"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_ITENS"
            lPilhaRetorno.Push(48)
            GoTo Prox_9000

        End If
L_00048:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOP") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_PLSAUOP"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_PLSAUOP"
            lPilhaRetorno.Push(49)
            GoTo Prox_9000

        End If
L_00049:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PLSAUOPDP") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_PLSAUOPDP"
            lPilhaRetorno.Push(50)
            GoTo Prox_9000

        End If
L_00050:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PENSAO") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_PENSAO"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_PENSAO"
            lPilhaRetorno.Push(51)
            GoTo Prox_9000

        End If
L_00051:

        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_PA"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_PA"
            lPilhaRetorno.Push(52)
            GoTo Prox_9000

        End If
L_00052:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_ITENS_PA") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_ITENS_PA"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_ITENS_PA"
            lPilhaRetorno.Push(53)
            GoTo Prox_9000

        End If
L_00053:
        If CRRotinas.fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PENSAO_PA") Then


            sProcesso = "Removendo registros de ESO_S1202_RMRPPS_REC_PENSAO_PA"
            sSQL = "DELETE FROM ESO_S1202_RMRPPS_REC_PENSAO_PA"
            lPilhaRetorno.Push(54)
            GoTo Prox_9000

        End If
L_00054:
        If CRRotinas.fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB") Then


            sProcesso = "Removendo registros de ESO_S1210_PAGTO_REND_TRAB"
            sSQL = "DELETE FROM ESO_S1210_PAGTO_REND_TRAB"
            lPilhaRetorno.Push(55)
            GoTo Prox_9000

        End If
L_00055:
        If CRRotinas.fSeJaExisteTabela("ESO_S1210_PAGTO_REND_TRAB_PAG") Then


            sProcesso = "Removendo registros de ESO_S1210_PAGTO_REND_TRAB_PAG"
            sSQL = "DELETE FROM ESO_S1210_PAGTO_REND_TRAB_PAG"
            lPilhaRetorno.Push(56)
            GoTo Prox_9000

        End If
L_00056:
        If CRRotinas.fSeJaExisteTabela("ESO_S1220_PAGTO_BENEF_NI") Then


            sProcesso = "Removendo registros de ESO_S1220_PAGTO_BENEF_NI"
            sSQL = "DELETE FROM ESO_S1220_PAGTO_BENEF_NI"
            lPilhaRetorno.Push(57)
            GoTo Prox_9000

        End If
L_00057:
        If CRRotinas.fSeJaExisteTabela("ESO_S1250_MENSAL_AQS_PRODUCAO") Then


            sProcesso = "Removendo registros de ESO_S1250_MENSAL_AQS_PRODUCAO"
            sSQL = "DELETE FROM ESO_S1250_MENSAL_AQS_PRODUCAO"
            lPilhaRetorno.Push(58)
            GoTo Prox_9000

        End If
L_00058:
        If CRRotinas.fSeJaExisteTabela("ESO_S1260_MENSAL_COM_PRODUCAO") Then


            sProcesso = "Removendo registros de ESO_S1260_MENSAL_COM_PRODUCAO"
            sSQL = "DELETE FROM ESO_S1260_MENSAL_COM_PRODUCAO"
            lPilhaRetorno.Push(59)
            GoTo Prox_9000

        End If

L_00059:
        If CRRotinas.fSeJaExisteTabela("ESO_S1270_CAD_TRAB_AVUL_NP") Then


            sProcesso = "Removendo registros de ESO_S1270_CAD_TRAB_AVUL_NP"
            sSQL = "DELETE FROM ESO_S1270_CAD_TRAB_AVUL_NP"
            lPilhaRetorno.Push(60)
            GoTo Prox_9000

        End If

L_00060:
        If CRRotinas.fSeJaExisteTabela("ESO_S1280_INFO_COMPL_PERIODIC") Then


            sProcesso = "Removendo registros de ESO_S1280_INFO_COMPL_PERIODIC"
            sSQL = "DELETE FROM ESO_S1280_INFO_COMPL_PERIODIC"
            lPilhaRetorno.Push(61)
            GoTo Prox_9000

        End If
L_00061:
        If CRRotinas.fSeJaExisteTabela("ESO_S1298_REABERTURA_EVENTO") Then


            sProcesso = "Removendo registros de ESO_S1298_REABERTURA_EVENTO"
            sSQL = "DELETE FROM ESO_S1298_REABERTURA_EVENTO"
            lPilhaRetorno.Push(62)
            GoTo Prox_9000

        End If
L_00062:
        If CRRotinas.fSeJaExisteTabela("ESO_S1299_FECHAMENTO_EVENTO") Then


            sProcesso = "Removendo registros de ESO_S1299_FECHAMENTO_EVENTO"
            sSQL = "DELETE FROM ESO_S1299_FECHAMENTO_EVENTO"
            lPilhaRetorno.Push(63)
            GoTo Prox_9000

        End If
L_00063:
        If CRRotinas.fSeJaExisteTabela("ESO_S1300_CONTR_SIND_PATRON") Then


            sProcesso = "Removendo registros de ESO_S1300_CONTR_SIND_PATRON"
            sSQL = "DELETE FROM ESO_S1300_CONTR_SIND_PATRON"
            lPilhaRetorno.Push(64)
            GoTo Prox_9000

        End If
L_00064:
        If CRRotinas.fSeJaExisteTabela("ESO_S2299_REMUN") Then


            sProcesso = "Removendo registros de ESO_S2299_REMUN"
            sSQL = "DELETE FROM ESO_S2299_REMUN"
            lPilhaRetorno.Push(65)
            GoTo Prox_9000

        End If
L_00065:
        If CRRotinas.fSeJaExisteTabela("ESO_S2299_REMUN_REC") Then


            sProcesso = "Removendo registros de ESO_S2299_REMUN_REC"
            sSQL = "DELETE FROM ESO_S2299_REMUN_REC"
            lPilhaRetorno.Push(66)
            GoTo Prox_9000

        End If
L_00066:
        If CRRotinas.fSeJaExisteTabela("ESO_S2299_REMUN_REC_ITENS") Then


            sProcesso = "Removendo registros de ESO_S2299_REMUN_REC_ITENS"
            sSQL = "DELETE FROM ESO_S2299_REMUN_REC_ITENS"
            lPilhaRetorno.Push(67)
            GoTo Prox_9000

        End If
L_00067:
        If CRRotinas.fSeJaExisteTabela("ESO_S2299_REMUN_PROC_JUDICIAL") Then


            sProcesso = "Removendo registros de ESO_S2299_REMUN_PROC_JUDICIAL"
            sSQL = "DELETE FROM ESO_S2299_REMUN_PROC_JUDICIAL"
            lPilhaRetorno.Push(68)
            GoTo Prox_9000

        End If
L_00068:
        If CRRotinas.fSeJaExisteTabela("ESO_S2399_REMUN") Then


            sProcesso = "Removendo registros de ESO_S2399_REMUN"
            sSQL = "DELETE FROM ESO_S2399_REMUN"
            lPilhaRetorno.Push(69)
            GoTo Prox_9000

        End If
L_00069:
        If CRRotinas.fSeJaExisteTabela("ESO_S2399_REMUN_REC") Then


            sProcesso = "Removendo registros de ESO_S2399_REMUN_REC"
            sSQL = "DELETE FROM ESO_S2399_REMUN_REC"
            lPilhaRetorno.Push(70)
            GoTo Prox_9000

        End If
L_00070:
        If CRRotinas.fSeJaExisteTabela("ESO_S2399_REMUN_REC_ITENS") Then


            sProcesso = "Removendo registros de ESO_S2399_REMUN_REC_ITENS"
            sSQL = "DELETE FROM ESO_S2399_REMUN_REC_ITENS"
            lPilhaRetorno.Push(71)
            GoTo Prox_9000

        End If
L_00071:
        If CRRotinas.fSeJaExisteTabela("ESO_PROT_CONT") Then


            sProcesso = "Removendo registros de ESO_PROT_CONT"
            sSQL = "DELETE FROM ESO_PROT_CONT"
            lPilhaRetorno.Push(72)
            GoTo Prox_9000

        End If
L_00072:
        If CRRotinas.fSeJaExisteTabela("ESO_PROT_CONT_EVT") Then


            sProcesso = "Removendo registros de ESO_PROT_CONT_EVT"
            sSQL = "DELETE FROM ESO_PROT_CONT_EVT"
            lPilhaRetorno.Push(73)
            GoTo Prox_9000

        End If
L_00073:
        If CRRotinas.fSeJaExisteTabela("ESO_PROT_CONT_OCR_ENVIO") Then


            sProcesso = "Removendo registros de ESO_PROT_CONT_OCR_ENVIO"
            sSQL = "DELETE FROM ESO_PROT_CONT_OCR_ENVIO"
            lPilhaRetorno.Push(74)
            GoTo Prox_9000

        End If
L_00074:
        If CRRotinas.fSeJaExisteTabela("ESO_PROT_CONT_OCR_EVT") Then


            sProcesso = "Removendo registros de ESO_PROT_CONT_OCR_EVT"
            sSQL = "DELETE FROM ESO_PROT_CONT_OCR_EVT"
            lPilhaRetorno.Push(75)
            GoTo Prox_9000

        End If
L_00075:
        If CRRotinas.fSeJaExisteTabela("ESO_PROT_CONT_OCR_PROC") Then


            sProcesso = "Removendo registros de ESO_PROT_CONT_OCR_PROC"
            sSQL = "DELETE FROM ESO_PROT_CONT_OCR_PROC"
            lPilhaRetorno.Push(76)
            ' This is the last block, and its Case sends control to L_00076, where the final
            ' progress and the success result are set. Adding a table needs a new block, a new
            ' label, a new Case entry and a new divisor in place of 76 in fPerc.
            GoTo Prox_9000

        End If

L_00076:

        ' The bar is forced to 100 however many tables existed. For example, with only 60 tables
        ' present, the last DELETE reports 60 × 1.3158 ≈ 78.9, and the bar jumps from there to
        ' 100.
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        ' Success returns an empty string and falls into Finaliza below, so CR_Termina runs on
        ' this path too.
        fSvcPack690 = ""

' This is the shared exit for success and for the No answer in err_handler; the tablespace exit
' near the top calls CR_Termina on its own.
Finaliza:
        CRRotinas.oProg.CR_Termina()
        ' Exit Function keeps the normal path from falling through into err_handler and Prox_9000
        ' below.
        Exit Function

err_handler:
        ' The message is built as "(number)-description", followed by "Processo:" with the step
        ' label and then the SQL, each on its own line. For example, a failed DELETE in block 5
        ' shows its error number and description, then "Processo: Removendo registros de
        ' ESO_ACID_TRAB_AG_CAUSADOR", then "DELETE FROM ESO_ACID_TRAB_AG_CAUSADOR".
        sErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL
        ' The question is appended straight after the SQL text with no line break, as
        ' "...!Continua atualização?". Only Yes continues; any other answer stops the run.
        If MsgBox6(sErro & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues at the statement after the one that failed. For a failed
            ' Execute that is the Access check, so progress still advances, the pushed number is
            ' still popped and the run moves on to the next table.
            Resume Next
        End If
        ' Only the No path stores the error text as the result. When the user answers Yes, the
        ' result is assigned only later, at L_00076.
        fSvcPack690 = sErro
        ' Answering No ends the run. Resume clears the error and goes to Finaliza so
        ' CR_Termina still runs, and the caller gets the error text instead of an empty string.
        Resume Finaliza


' This shared block is reached only by GoTo from a table block, after sSQL, sProcesso and a return
' number are in place. It runs the statement, applies the Access-only name step, advances progress
' and then returns by popping the stack.
Prox_9000:


        'Padroniza script
        Call AtualizaPostgres(sSQL)
        ' The statement text is run on the shared CRRotinas.mHdlADO connection, right after
        ' AtualizaPostgres has been called with the same sSQL.
        CRRotinas.mHdlADO.Execute(sSQL)
        If CRRotinas.mClasseBD = 0 Then 'Só para Access - Colocação da permissao no TableEstruturaControle
            ' This looks for the marker "CREATE " & mTableComplemento & " TABLE". Every statement
            ' built in this function is a DELETE FROM, so InStr returns 0 here and the extraction
            ' below is not entered on this run.
            iIniTable = InStr(sSQL, "CREATE " & CRRotinas.mTableComplemento & " TABLE")
            If iIniTable Then
                ' The position of the first "(" in the statement is taken as the end of the table
                ' name.
                iFimTable = InStr(sSQL, "(")
                ' This takes the text between the end of the marker and the "(". With the marker
                ' at position s and of length L, and "(" at position p, Mid starts at s + L and
                ' takes p − s − L characters, and Trim removes the surrounding spaces. If the
                ' statement has no "(", p is 0, the length comes out negative and Mid raises an
                ' error that goes to err_handler.
                sDSC_TAB = VB.Trim(Mid(sSQL, iIniTable + Len("CREATE " & CRRotinas.mTableComplemento & " TABLE"), iFimTable - iIniTable - Len("CREATE " & CRRotinas.mTableComplemento & " TABLE")))
                Call CRRotinas.sSetPermiteStrNula(sDSC_TAB)
            End If
        End If

        'Coloca Progressao
        iID_Atual = iID_Atual + 1
        ' Progress is iID_Atual × fPerc, with the current sProcesso as the caption. For example,
        ' the 3rd executed DELETE shows 3 × 1.3158 ≈ 3.95.
        iIniTable = CRRotinas.oProg.CR_SetProgresso(sProcesso, iID_Atual * fPerc)
        DoEvents6()

        ' An empty stack here would mean Prox_9000 was entered with no pending return. Raising
        ' error 3 sends that case to err_handler, where it is reported like any other failure.
        If lPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' This pops the number of the block that jumped here and resumes at the label right after
        ' that block. For example, 5 resumes at L_0005, which goes on to check ESO_AVISO_PREVIO.
        Select Case lPilhaRetorno.Pop()
            Case 1
                GoTo L_0001
            Case 2
                GoTo L_0002
            Case 3
                GoTo L_0003
            Case 4
                GoTo L_0004
            Case 5
                GoTo L_0005
            Case 6
                GoTo L_0006
            Case 7
                GoTo L_0007
            Case 8
                GoTo L_0008
            Case 9
                GoTo L_0009
            Case 10
                GoTo L_00010
            Case 11
                GoTo L_00011
            Case 12
                GoTo L_00012
            Case 13
                GoTo L_00013
            Case 14
                GoTo L_00014
            Case 15
                GoTo L_00015
            Case 16
                GoTo L_00016
            Case 17
                GoTo L_00017
            Case 18
                GoTo L_00018
            Case 19
                GoTo L_00019
            Case 20
                GoTo L_00020
            Case 21
                GoTo L_00021
            Case 22
                GoTo L_00022
            Case 23
                GoTo L_00023
            Case 24
                GoTo L_00024
            Case 25
                GoTo L_00025
            Case 26
                GoTo L_00026
            Case 27
                GoTo L_00027
            Case 28
                GoTo L_00028
            Case 29
                GoTo L_00029
            Case 30
                GoTo L_00030
            Case 31
                GoTo L_00031
            Case 32
                GoTo L_00032
            Case 33
                GoTo L_00033
            Case 34
                GoTo L_00034
            Case 35
                GoTo L_00035
            Case 36
                GoTo L_00036
            Case 37
                GoTo L_00037
            Case 38
                GoTo L_00038
            Case 39
                GoTo L_00039
            Case 40
                GoTo L_00040
            Case 41
                GoTo L_00041
            Case 42
                GoTo L_00042
            Case 43
                GoTo L_00043
            Case 44
                GoTo L_00044
            Case 45
                GoTo L_00045
            Case 46
                GoTo L_00046
            Case 47
                GoTo L_00047
            Case 48
                GoTo L_00048
            Case 49
                GoTo L_00049
            Case 50
                GoTo L_00050
            Case 51
                GoTo L_00051
            Case 52
                GoTo L_00052
            Case 53
                GoTo L_00053
            Case 54
                GoTo L_00054
            Case 55
                GoTo L_00055
            Case 56
                GoTo L_00056
            Case 57
                GoTo L_00057
            Case 58
                GoTo L_00058
            Case 59
                GoTo L_00059
            Case 60
                GoTo L_00060
            Case 61
                GoTo L_00061
            Case 62
                GoTo L_00062
            Case 63
                GoTo L_00063
            Case 64
                GoTo L_00064
            Case 65
                GoTo L_00065
            Case 66
                GoTo L_00066
            Case 67
                GoTo L_00067
            Case 68
                GoTo L_00068
            Case 69
                GoTo L_00069
            Case 70
                GoTo L_00070
            Case 71
                GoTo L_00071
            Case 72
                GoTo L_00072
            Case 73
                GoTo L_00073
            Case 74
                GoTo L_00074
            Case 75
                GoTo L_00075
            ' Case 76 resumes at L_00076, past the last table, so the run ends through the success
            ' assignment and Finaliza.
            Case 76
                GoTo L_00076
        End Select


    End Function
End Module
