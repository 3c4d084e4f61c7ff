Option Strict Off
Option Explicit On
Imports VBLibrary

Partial Module Pack2
    ' Database classes, from the HorasDia statements (Sybase is the Sybase/SAP HANA class 4).
    Private Enum TipoBD
        ''' <summary>
        ''' TipoBD members are matched against mClasseBD only in the HorasDia Select Case, where
        ''' each value from 0 to 4 picks one ALTER syntax. The tablespace request and the CREATE
        ''' TABLE placement test mClasseBD = 1 as a literal. That is the same value as Oracle here,
        ''' so renumbering this member would split the two ways of recognising Oracle.
        ''' </summary>
        Access = 0
        Oracle = 1
        SQLServer = 2
        PostgreSQL = 3
        Sybase = 4
    End Enum
    ' fTpDado type codes.
    Private Enum Tipo
        ''' <summary>
        ''' Each member is passed to fTpDado as its first argument, and only the member names appear
        ''' in the statements below. The numbers here must therefore stay equal to the codes fTpDado
        ''' expects. Changing one would change the type of every column built with that member.
        ''' </summary>
        numerico2 = 3
        numerico4 = 4
        valor = 7
        data = 8
        alfanumerico = 10
    End Enum
	
    ''' <summary>
    ''' Applies update 851. It adds missing eSocial columns and tables, widens some existing columns
    ''' and changes rubESIRRF 0 to 9. It changes HorasDia once per version and records the update in
    ''' SIS_CONTROLE_SERVICO. It returns an empty string on reaching the end, including when the
    ''' user chose to continue past errors. Otherwise it returns the tablespace message or the text
    ''' of the error that stopped it.
    ''' </summary>
    Function fSvcPack851() As String

        Dim ocnt As New System.Collections.Generic.Stack(Of Integer)

        ' Set before anything else, so errors from the progress window, the existence checks and
        ' every statement all reach the prompt at Err_Renamed.
        On Error GoTo Err_Renamed

        ' Holds the statement of the current step. Every block rebuilds it from scratch before
        ' running it, and its last value is the text shown with any error.
        Dim sSQL As String
        Dim rsAux As ADODB.Recordset
        ' Starts empty, so an error raised before the first labelled step, for example while the
        ' progress window is being configured, shows an empty process name in the prompt.
        Dim sProcesso As String = ""
        ' Passed to every Executa call. This function never assigns it after giving it this empty
        ' string.
        Dim sTabAux As String = ""
        ' Set to zero just before the first step and then passed to every Executa call. Nothing in
        ' this function reads it back.
        Dim iCont As Short

        ' Filled only inside the handler. It also becomes the function's result when the user
        ' declines to continue, so callers receive the same text the prompt showed, without the
        ' question appended to it.
        Dim sErroTitulo As String = ""

        ' These four strings start empty, and InicializaVariaveis fills them before the first
        ' block. Blocks that add columns join them as table name, sInc, sAP, column list, sFP.
        ' Blocks that change an existing column use sAlt in place of sInc. Each kind has its
        ' matching guard: Not fSeJaExisteColuna for sInc and fSeJaExisteColuna for sAlt.
        Dim sAlt As String = ""
        Dim sInc As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""
        ' Holds the progress step computed below. It is passed unchanged to every Executa call,
        ' and this function never changes it after the assignment.
        Dim dProgress As Double

        ' Used in the window title, which reads "Atualização #851", and in the INSERT into
        ' SIS_CONTROLE_SERVICO.
        Const iAtualizacao As String = "851"


        ' The window is configured here and closed with CR_Termina on each way out: the early
        ' return when tablespaces are refused, and Exit_Renamed, which both the success path and a
        ' No in the handler reach.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #" & iAtualizacao
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        iCont = 0

        ' 100 / 63 gives about 1.5873, so the call below places the bar at roughly 1.59 percent
        ' for the Verificação stage. The last progress call before the exit sets 100 directly
        ' instead of deriving it from this step.
        dProgress = 100 / 63
        CRRotinas.oProg.CR_SetProgresso("Verificação", dProgress * 1)

        VB6Methods.DoEvents6()

        '------------------------------------------------------------------------------------------------------------------------

        If mClasseBD = 1 Then 'Oracle
            ' Only Oracle needs this. The CREATE TABLE statements below put table data in
            ' gsTSDADOS and primary-key indexes in gsTSINDEX, so both must be set. The request is
            ' made whenever either one is empty, even if no table will end up being created.
            If (gsTSDADOS = "") Or (gsTSINDEX = "") Then
                ' Labelled before the dialog opens, so an error raised while showing it is
                ' reported under this name rather than with an empty label.
                sProcesso = "Solicitação Tablespaces"
                ' The first argument 1 shows the dialog modally, so the test below reads
                ' gfTSStatus only after the user has closed it. The CREATE TABLE statements later
                ' read gsTSDADOS and gsTSINDEX directly, and nothing else in this function assigns
                ' them.
                SPTablespace.Show(1, Nothing)
                ' Stops before any statement has run, so the database is left unchanged.
                If gfTSStatus = False Then
                    ' This is the only non-empty result not built by the handler. It does not
                    ' start with an error number in parentheses, which sets it apart from the
                    ' handler's texts.
                    fSvcPack851 = "Tablespaces não informadas!"
                    ' Closed here directly because Exit Function skips Exit_Renamed, the other
                    ' place where the window is closed.
                    CRRotinas.oProg.CR_Termina()
                    Exit Function
                End If
            End If
        End If

        ' Every ALTER below is built from these four strings, so this call must come before the
        ' first block.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)

        'RUBRICA
        If Not fSeJaExisteColuna("RUBRICA", "rubESindApurIR") Then
            ' In every block sProcesso is set before sSQL, and both are set before Executa runs.
            ' An error from Executa therefore shows a label and a statement that belong to the
            ' same step.
            sProcesso = "Alterando RUBRICA"
            ' Each column name is concatenated straight onto the previous fTpDado output with
            ' nothing between them. Any separator between columns, and whatever closes the list
            ' before sFP, therefore has to come from fTpDado according to its last argument.
            sSQL = "ALTER TABLE RUBRICA" & sInc & sAP
            ' Single-column groups pass 2 as the last argument of fTpDado. In multi-column groups
            ' every column but the last passes 3, and the last passes 4. Keep this pattern when
            ' adding, removing or reordering columns.
            sSQL = sSQL & "rubESindApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            ' Each change goes through Executa with sTabAux, iCont, sProcesso and dProgress. If it
            ' raises an error, control jumps to Err_Renamed. On Yes it resumes after this call, so
            ' the block ends and the next guard runs.
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1200_REMUN 
        If Not fSeJaExisteColuna("ESO_S1200_REMUN", "listaDiasTrabInterm") Then
            ' ESO_S1200_REMUN is changed by two separate blocks, this one for listaDiasTrabInterm
            ' and a later one for indGuia. Each tests only its own column, so either can run
            ' without the other.
            sProcesso = "Alterando ESO_S1200_REMUN"
            sSQL = "ALTER TABLE ESO_S1200_REMUN" & sInc & sAP
            sSQL = sSQL & "listaDiasTrabInterm " & fTpDado(Tipo.alfanumerico, 250, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1200_REMUN_REC_ITENS
        If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS", "indApurIR") Then
            ' indApurIR is added with the same numerico2 definition to several tables: the
            ' REC_ITENS and REC_ITENS_PA tables of S1200, S2299 and S1202, the S1207 pair whose
            ' second table ends in _P, and ESO_S2399_REMUN_REC_ITENS. Each table has its own
            ' guard, so one that already has the column is skipped without affecting the others.
            sProcesso = "Alterando ESO_S1200_REMUN_REC_ITENS"
            sSQL = "ALTER TABLE ESO_S1200_REMUN_REC_ITENS" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1200_REMUN_REC_ITENS_PA
        If Not fSeJaExisteColuna("ESO_S1200_REMUN_REC_ITENS_PA", "indApurIR") Then
            sProcesso = "Alterando ESO_S1200_REMUN_REC_ITENS_PA"
            sSQL = "ALTER TABLE ESO_S1200_REMUN_REC_ITENS_PA" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_REG_PRELIMINAR
        If Not fSeJaExisteColuna("ESO_REG_PRELIMINAR", "matriculaESocial") Then
            ' Only matriculaESocial is tested. A table that already has it skips all nine columns.
            ' A table that lacks it receives all nine in one statement, even if some of the other
            ' eight are already there.
            sProcesso = "Alterando ESO_REG_PRELIMINAR"
            sSQL = "ALTER TABLE ESO_REG_PRELIMINAR" & sInc & sAP
            sSQL = sSQL & "matriculaESocial" & " " & fTpDado(Tipo.alfanumerico, 30, False, 3)
            sSQL = sSQL & "codCateg" & " " & fTpDado(Tipo.alfanumerico, 3, False, 3)
            sSQL = sSQL & "natAtividade" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "codCargo " & fTpDado(Tipo.alfanumerico, 8, False, 3)
            sSQL = sSQL & "CBOCargo " & fTpDado(Tipo.alfanumerico, 10, False, 3)
            sSQL = sSQL & "vlrSalFixo" & " " & fTpDado(Tipo.valor, 0, False, 3)
            sSQL = sSQL & "unidSalFixo" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "tpContrato " & fTpDado(Tipo.numerico2, 0, False, 3)
            ' dtTermino is last and passes 4. A column added after it must take the 4, and
            ' dtTermino then passes 3.
            sSQL = sSQL & "dtTermino" & " " & fTpDado(Tipo.data, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)

        End If

        'ESO_PROCESSO_ESOCIAL
        If fSeJaExisteTabela("ESO_PROCESSO_ESOCIAL") Then
            ' The table itself is tested first, so a database without ESO_PROCESSO_ESOCIAL skips
            ' this block instead of sending an ALTER to a table that is not there.
            If Not fSeJaExisteColuna("ESO_PROCESSO_ESOCIAL", "eprCodSusp1") Then
                sProcesso = "Alterando ESO_PROCESSO_ESOCIAL"
                ' The statement adds 80 columns, four per numbered set, and eprCodSusp1 is the
                ' only one tested. A database that already has eprCodSusp1 gets none of the other
                ' 79 from this block, and one that lacks it gets all 80 at once.
                sSQL = "ALTER TABLE ESO_PROCESSO_ESOCIAL" & sInc & sAP
                sSQL = sSQL & "eprCodSusp1 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao1" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao1" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito1" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp2 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao2" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao2" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito2" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp3 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao3" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao3" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito3" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp4 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao4" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao4" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito4" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp5 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao5" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao5" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito5" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp6 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao6" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao6" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito6" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp7 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao7" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao7" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito7" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp8 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao8" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao8" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito8" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp9 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao9" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao9" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito9" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp10 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao10" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao10" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito10" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp11 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao11" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao11" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito11" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp12 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao12" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao12" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito12" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp13 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao13" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao13" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito13" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp14 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao14" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao14" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito14" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp15 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao15" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao15" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito15" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp16 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao16" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao16" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito16" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp17 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao17" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao17" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito17" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp18 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao18" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao18" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito18" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp19 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao19" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao19" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "eprIndDeposito19" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprCodSusp20 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "eprIndDecisao20" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "eprDtDecisao20" & " " & fTpDado(Tipo.data, 0, False, 3)
                ' There are 20 numbered sets of four columns, and only eprIndDeposito20 passes 4.
                ' A 21st set must take over that 4 on its own last column.
                sSQL = sSQL & "eprIndDeposito20" & " " & fTpDado(Tipo.numerico2, 0, False, 4)
                sSQL = sSQL & sFP
                Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
            End If
        End If

        'ESO_S1070_TAB_PROCESSO
        If fSeJaExisteTabela("ESO_S1070_TAB_PROCESSO") Then
            If Not fSeJaExisteColuna("ESO_S1070_TAB_PROCESSO", "CodSusp1") Then
                sProcesso = "Alterando ESO_S1070_TAB_PROCESSO"
                ' Same twenty-set layout and single guard as ESO_PROCESSO_ESOCIAL, without the epr
                ' prefix. The second column of each set here is IndSusp, alphanumeric of length 5,
                ' where the other table has the numeric IndDecisao.
                sSQL = "ALTER TABLE ESO_S1070_TAB_PROCESSO" & sInc & sAP
                sSQL = sSQL & "CodSusp1 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp1" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao1" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito1" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp2 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp2" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao2" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito2" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp3 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp3" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao3" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito3" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp4 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp4" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao4" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito4" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp5 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp5" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao5" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito5" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp6 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp6" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao6" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito6" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp7 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp7" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao7" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito7" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp8 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp8" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao8" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito8" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp9 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp9" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao9" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito9" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp10 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp10" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao10" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito10" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp11 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp11" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao11" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito11" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp12 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp12" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao12" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito12" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp13 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp13" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao13" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito13" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp14 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp14" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao14" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito14" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp15 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp15" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao15" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito15" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp16 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp16" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao16" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito16" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp17 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp17" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao17" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito17" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp18 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp18" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao18" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito18" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp19 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp19" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao19" & " " & fTpDado(Tipo.data, 0, False, 3)
                sSQL = sSQL & "IndDeposito19" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
                sSQL = sSQL & "CodSusp20 " & fTpDado(Tipo.alfanumerico, 20, False, 3)
                sSQL = sSQL & "IndSusp20" & " " & fTpDado(Tipo.alfanumerico, 5, False, 3)
                sSQL = sSQL & "DtDecisao20" & " " & fTpDado(Tipo.data, 0, False, 3)
                ' As in ESO_PROCESSO_ESOCIAL, only the last column of the twentieth set passes 4.
                sSQL = sSQL & "IndDeposito20" & " " & fTpDado(Tipo.numerico2, 0, False, 4)
                sSQL = sSQL & sFP
                Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
            End If
        End If


        'HIST_AFASTAMENTO
        If Not fSeJaExisteColuna("HIST_AFASTAMENTO", "hafESMEcnpjMandElet") Then
            ' Three columns, tested by the first one only. Types differ from similarly named
            ' columns elsewhere. hafESMEindRemunCargo is numerico2 here, while MEindRemunCargo in
            ' ESO_AFAST_TEMPORARIO is alphanumeric of length 1. hafESCessaoRespRemun is numerico2,
            ' while CessaoRespRemun in ESO_AFAST_CESSAO is alphanumeric of length 20.
            sProcesso = "Alterando HIST_AFASTAMENTO"
            sSQL = "ALTER TABLE HIST_AFASTAMENTO" & sInc & sAP
            sSQL = sSQL & "hafESMEcnpjMandElet " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "hafESMEindRemunCargo" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "hafESCessaoRespRemun" & " " & fTpDado(Tipo.numerico2, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_AFAST_TEMPORARIO
        If Not fSeJaExisteColuna("ESO_AFAST_TEMPORARIO", "perAqsDtInicio") Then
            ' perAqsDtInicio and perAqsDtFim are both dates and are added together. The first one
            ' is the guard, so the pair is added or skipped as a unit.
            sProcesso = "Alterando ESO_AFAST_TEMPORARIO"
            sSQL = "ALTER TABLE ESO_AFAST_TEMPORARIO" & sInc & sAP
            sSQL = sSQL & "perAqsDtInicio " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "perAqsDtFim" & " " & fTpDado(Tipo.data, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' This block has its own check column, separate from the block above. Databases that
        ' already have perAqsDtInicio still get these two columns.
        If Not fSeJaExisteColuna("ESO_AFAST_TEMPORARIO", "MEcnpjMandElet") Then
            sProcesso = "Alterando ESO_AFAST_TEMPORARIO"
            sSQL = "ALTER TABLE ESO_AFAST_TEMPORARIO" & sInc & sAP
            sSQL = sSQL & "MEcnpjMandElet " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "MEindRemunCargo" & " " & fTpDado(Tipo.alfanumerico, 1, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_AFAST_CESSAO
        If Not fSeJaExisteColuna("ESO_AFAST_CESSAO", "CessaoRespRemun") Then
            sProcesso = "Alterando ESO_AFAST_CESSAO"
            sSQL = "ALTER TABLE ESO_AFAST_CESSAO" & sInc & sAP
            sSQL = sSQL & "CessaoRespRemun " & fTpDado(Tipo.alfanumerico, 20, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_SAU_LOT_CARGO_RISCO_EPI
        If fSeJaExisteColuna("ESO_SAU_LOT_CARGO_RISCO_EPI", "emeNroCA") Then
            ' The guard is positive here because sAlt changes a column that must already exist.
            ' The current length is not checked, so this statement is sent again on every run
            ' while emeNroCA exists, each time setting it to alphanumeric 255.
            sProcesso = "Alterando ESO_SAU_LOT_CARGO_RISCO_EPI"
            sSQL = "ALTER TABLE ESO_SAU_LOT_CARGO_RISCO_EPI" & sAlt & sAP
            sSQL = sSQL & "emeNroCA " & fTpDado(Tipo.alfanumerico, 255, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_COND_AMB_TRAB_EPI
        If fSeJaExisteColuna("ESO_COND_AMB_TRAB_EPI", "caEPI") Then
            ' Same form as the emeNroCA block: caEPI is set to alphanumeric 255 on every run in
            ' which the column exists.
            sProcesso = "Alterando ESO_COND_AMB_TRAB_EPI"
            sSQL = "ALTER TABLE ESO_COND_AMB_TRAB_EPI" & sAlt & sAP
            sSQL = sSQL & "caEPI " & fTpDado(Tipo.alfanumerico, 255, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_COND_AMB_TRAB_ATIV
        If Not fSeJaExisteColuna("ESO_COND_AMB_TRAB_ATIV", "localAmbiente") Then
            ' Four columns tested by localAmbiente alone. nrInsc, alphanumeric of 20, is the last
            ' and passes 4.
            sProcesso = "Alterando ESO_COND_AMB_TRAB_ATIV"
            sSQL = "ALTER TABLE ESO_COND_AMB_TRAB_ATIV" & sInc & sAP
            sSQL = sSQL & "localAmbiente" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "dscSetor " & fTpDado(Tipo.alfanumerico, 99, False, 3)
            sSQL = sSQL & "tpInsc" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "nrInsc" & " " & fTpDado(Tipo.alfanumerico, 20, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_REINTEGRACAO
        If Not fSeJaExisteColuna("ESO_REINTEGRACAO", "codMotAfast") Then
            sProcesso = "Alterando ESO_REINTEGRACAO"
            sSQL = "ALTER TABLE ESO_REINTEGRACAO" & sInc & sAP
            sSQL = sSQL & "codMotAfast" & " " & fTpDado(Tipo.alfanumerico, 2, False, 3)
            sSQL = sSQL & "dtIniAfast" & " " & fTpDado(Tipo.data, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2299_REMUN_REC_ITENS
        If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_ITENS", "indApurIR") Then
            sProcesso = "Alterando ESO_S2299_REMUN_REC_ITENS"
            sSQL = "ALTER TABLE ESO_S2299_REMUN_REC_ITENS" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2299_REMUN_REC_ITENS_PA
        If Not fSeJaExisteColuna("ESO_S2299_REMUN_REC_ITENS_PA", "indApurIR") Then
            sProcesso = "Alterando ESO_S2299_REMUN_REC_ITENS_PA"
            sSQL = "ALTER TABLE ESO_S2299_REMUN_REC_ITENS_PA" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2299_REMUN
        If Not fSeJaExisteColuna("ESO_S2299_REMUN", "listaDiasTrabInterm") Then
            ' ESO_S2299_REMUN gets three separate blocks in this function: listaDiasTrabInterm
            ' here, dtAvisoPrevio next, and indGuia further down. Each has its own guard, so they
            ' do not depend on one another.
            sProcesso = "Alterando ESO_S2299_REMUN"
            sSQL = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
            sSQL = sSQL & "listaDiasTrabInterm " & fTpDado(Tipo.alfanumerico, 250, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2299_REMUN
        If Not fSeJaExisteColuna("ESO_S2299_REMUN", "dtAvisoPrevio") Then
            sProcesso = "Alterando ESO_S2299_REMUN"
            sSQL = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
            sSQL = sSQL & "dtAvisoPrevio " & fTpDado(Tipo.data, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_S1202_RMRPPS
        If Not fSeJaExisteColuna("ESO_S1202_RMRPPS", "infComplNmTrab") Then
            ' Seven columns tested by infComplNmTrab. Two of them, infComplDtNascto and dtAdm, use
            ' Tipo.data, and tpInscAnt closes the group with 4.
            sProcesso = "Alterando ESO_S1202_RMRPPS"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS" & sInc & sAP
            sSQL = sSQL & "infComplNmTrab " & fTpDado(Tipo.alfanumerico, 80, False, 3)
            sSQL = sSQL & "infComplDtNascto" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "cnpjEmpregAnt" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "matricAnt" & " " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "dtAdm" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "obsInfoCompl " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "tpInscAnt" & " " & fTpDado(Tipo.numerico2, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1202_RMRPPS_REC_ITENS
        If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_ITENS", "indApurIR") Then
            sProcesso = "Alterando ESO_S1202_RMRPPS_REC_ITENS"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC_ITENS" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1202_RMRPPS_REC_ITENS_PA
        If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_ITENS_PA", "indApurIR") Then
            sProcesso = "Alterando ESO_S1202_RMRPPS_REC_ITENS_PA"
            sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC_ITENS_PA" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1202_RMRPPS_REC_PA
        If fSeJaExisteTabela("ESO_S1202_RMRPPS_REC_PA") Then
            ' The table is tested first, as in the ESO_PROCESSO_ESOCIAL and ESO_S1070_TAB_PROCESSO
            ' blocks. These three are the only ALTER blocks in this function with a table test.
            If Not fSeJaExisteColuna("ESO_S1202_RMRPPS_REC_PA", "remunSuc") Then
                sProcesso = "Alterando ESO_S1202_RMRPPS_REC_PA"
                sSQL = "ALTER TABLE ESO_S1202_RMRPPS_REC_PA" & sInc & sAP
                sSQL = sSQL & "remunSuc " & fTpDado(Tipo.alfanumerico, 1, False, 2)
                sSQL = sSQL & sFP
                Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
            End If
        End If

        ' ESO_S1207_BEN_PREV_REC_ITENS
        If Not fSeJaExisteColuna("ESO_S1207_BEN_PREV_REC_ITENS", "indApurIR") Then
            sProcesso = "Alterando ESO_S1207_BEN_PREV_REC_ITENS"
            sSQL = "ALTER TABLE ESO_S1207_BEN_PREV_REC_ITENS" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1207_BEN_PREV_REC_ITENS_P
        If Not fSeJaExisteColuna("ESO_S1207_BEN_PREV_REC_ITENS_P", "indApurIR") Then
            ' The table name ends in _P, and the guard, the ALTER and the label all use that same
            ' text.
            sProcesso = "Alterando ESO_S1207_BEN_PREV_REC_ITENS_P"
            sSQL = "ALTER TABLE ESO_S1207_BEN_PREV_REC_ITENS_P" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2399_REMUN_REC_ITENS
        If Not fSeJaExisteColuna("ESO_S2399_REMUN_REC_ITENS", "indApurIR") Then
            sProcesso = "Alterando ESO_S2399_REMUN_REC_ITENS"
            sSQL = "ALTER TABLE ESO_S2399_REMUN_REC_ITENS" & sInc & sAP
            sSQL = sSQL & "indApurIR " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'CAD_BENEF_PREVIDENCIA
        If Not fSeJaExisteColuna("CAD_BENEF_PREVIDENCIA", "cbpDtTermBenefIn") Then
            ' CAD_BENEF_PREVIDENCIA is changed by two blocks: this one with four columns guarded
            ' by cbpDtTermBenefIn, and a later one with twelve columns guarded by cbpIndSitBenef.
            sProcesso = "Alterando CAD_BENEF_PREVIDENCIA"
            sSQL = "ALTER TABLE CAD_BENEF_PREVIDENCIA" & sInc & sAP
            sSQL = sSQL & "cbpDtTermBenefIn " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "cbpMtvTermBenefIn" & " " & fTpDado(Tipo.alfanumerico, 2, False, 3)
            sSQL = sSQL & "cbpDtEfetivReativ" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "cbpDtEfeitoReativ" & " " & fTpDado(Tipo.data, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2410_BENEF_PREVID
        If Not fSeJaExisteColuna("ESO_S2410_BENEF_PREVID", "dtTermBeneficio") Then
            ' ESO_S2410_BENEF_PREVID is also changed by two blocks, guarded by dtTermBeneficio
            ' here and by IndSitBenef later.
            sProcesso = "Alterando ESO_S2410_BENEF_PREVID"
            sSQL = "ALTER TABLE ESO_S2410_BENEF_PREVID" & sInc & sAP
            sSQL = sSQL & "dtTermBeneficio " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "mtvBeneficio" & " " & fTpDado(Tipo.alfanumerico, 2, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2418_BENEF_PREVID
        If Not fSeJaExisteTabela("ESO_S2418_BENEF_PREVID") Then
            ' The whole block is skipped once the table exists. Any later column added to
            ' ESO_S2418_BENEF_PREVID therefore needs its own fSeJaExisteColuna block rather than a
            ' change to this column list.
            sProcesso = "Criando ESO_S2418_BENEF_PREVID"
            ' mTableComplemento goes between CREATE and TABLE for every database type.
            sSQL = "CREATE " & mTableComplemento & " TABLE ESO_S2418_BENEF_PREVID ("
            ' The columns that pass True as the third argument of fTpDado are exactly the
            ' primary-key columns listed below. Keep the two in step when the key changes.
            sSQL = sSQL & "DataGeracao  " & fTpDado(Tipo.data, 0, True, 0)
            ' The generation time is stored as 8-character text next to the DataGeracao date, and
            ' both are key columns.
            sSQL = sSQL & "HoraGeracao " & fTpDado(Tipo.alfanumerico, 8, True, 0)
            sSQL = sSQL & "CodEmpresa " & fTpDado(Tipo.alfanumerico, 3, True, 0)
            sSQL = sSQL & "Competencia " & fTpDado(Tipo.numerico4, 0, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "cpfTrab " & fTpDado(Tipo.alfanumerico, 20, False, 0)
            sSQL = sSQL & "nisTrab " & fTpDado(Tipo.alfanumerico, 20, False, 0)
            sSQL = sSQL & "CodPessoa " & fTpDado(Tipo.numerico4, 0, False, 0)
            ' A key column in the middle of the list. The key order is set by the constraint
            ' below, not by where the columns appear here.
            sSQL = sSQL & "chvIdentificacao " & fTpDado(Tipo.alfanumerico, 50, True, 0)
            sSQL = sSQL & "matricula " & fTpDado(Tipo.alfanumerico, 30, False, 0)
            sSQL = sSQL & "ESTipoCategoria " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "ESTipoVinculo " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "IndExportacao " & fTpDado(Tipo.alfanumerico, 1, False, 0)
            sSQL = sSQL & "Exportado " & fTpDado(Tipo.alfanumerico, 1, False, 0)
            sSQL = sSQL & "Evento " & fTpDado(Tipo.alfanumerico, 6, False, 0)
            sSQL = sSQL & "idEvento " & fTpDado(Tipo.alfanumerico, 50, False, 0)
            sSQL = sSQL & "indRetificacao " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "nrRecibo " & fTpDado(Tipo.alfanumerico, 50, False, 0)
            sSQL = sSQL & "tpAmb " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "procEmi " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "verProc " & fTpDado(Tipo.alfanumerico, 20, False, 0)
            sSQL = sSQL & "tpInscricao " & fTpDado(Tipo.numerico2, 0, False, 0)
            sSQL = sSQL & "nrInscricao " & fTpDado(Tipo.alfanumerico, 20, False, 0)
            sSQL = sSQL & "nomeTrab " & fTpDado(Tipo.alfanumerico, 80, False, 0)
            sSQL = sSQL & "cpfBenef " & fTpDado(Tipo.alfanumerico, 20, False, 0)
            ' nrBenef and tpBenef sit near the end of the column list but are the last two key
            ' columns, in reverse order: the constraint lists tpBenef before nrBenef.
            sSQL = sSQL & "nrBenef " & fTpDado(Tipo.alfanumerico, 50, True, 0)
            sSQL = sSQL & "dtBenef " & fTpDado(Tipo.data, 0, False, 0)
            sSQL = sSQL & "tpBenef " & fTpDado(Tipo.alfanumerico, 10, True, 0)
            sSQL = sSQL & "dtEfetReativ " & fTpDado(Tipo.data, 0, False, 0)
            sSQL = sSQL & "dtEfeito " & fTpDado(Tipo.data, 0, False, 0)
            ' Every column here passes 0 as the last argument, and the next text appended is
            ' Constraint with nothing in between. The separator after this column must therefore
            ' come from fTpDado.
            sSQL = sSQL & "nrReciboRetorno " & fTpDado(Tipo.alfanumerico, 50, False, 0)
            ' The key includes tpBenef and nrBenef. One chvIdentificacao can therefore hold
            ' several benefits for the same generation date, time, company and Competencia.
            sSQL = sSQL & "Constraint PK_S2418BPR "
            sSQL = sSQL & "Primary Key(DataGeracao, HoraGeracao, CodEmpresa, Competencia, chvIdentificacao, tpBenef, nrBenef)"
            ' On Oracle the key's index is placed with USING INDEX TABLESPACE before the closing
            ' parenthesis, and the table's own TABLESPACE follows it. Other databases just close
            ' the column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            ' The table statement is sent before the index statement is built, so the index is
            ' only attempted after this CREATE has run.
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)

            sProcesso = "Criando Indice ID de ESO_S2418_BENEF_PREVID"
            ' This sits inside the same guard as the CREATE TABLE. Once the table exists, a rerun
            ' does not try the index again, so an index that failed here is not retried.
            sSQL = "CREATE INDEX IDX_S2418 ON ESO_S2418_BENEF_PREVID(IdEvento)"
            ' Only Oracle gets a TABLESPACE clause for this index, using gsTSINDEX as the key
            ' index does. Other databases create it without a placement clause.
            If mClasseBD = 1 Then sSQL = sSQL & " TABLESPACE " & gsTSINDEX
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)

        End If

        'TPCDIRRF
        If Not fSeJaExisteTabela("TPCDIRRF") Then
            ' Created only when missing. Unlike ESO_S2418_BENEF_PREVID it gets no secondary index,
            ' and its single key column cadCodDetAssunto is alphanumeric of length 10.
            sProcesso = "Criando TPCDIRRF"
            sSQL = "CREATE " & mTableComplemento & " TABLE TPCDIRRF ("
            sSQL = sSQL & "cadCodDetAssunto " & fTpDado(Tipo.alfanumerico, 10, True, 0)
            sSQL = sSQL & "cadDenominacao " & fTpDado(Tipo.alfanumerico, 250, False, 0)
            sSQL = sSQL & "cadReserva " & fTpDado(Tipo.alfanumerico, 20, False, 0)
            sSQL = sSQL & "Constraint PK_TPCDIRRF "
            sSQL = sSQL & "Primary Key(cadCodDetAssunto)"
            ' Same tablespace placement as ESO_S2418_BENEF_PREVID: on Oracle the key index goes to
            ' gsTSINDEX and the table to gsTSDADOS.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If

            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_S5002_IRRF
        If Not fSeJaExisteColuna("ESO_S5002_IRRF", "perRef") Then
            ' Four columns tested by perRef. dtPgto, a date, is the last and passes 4.
            sProcesso = "Alterando ESO_S5002_IRRF"
            sSQL = "ALTER TABLE ESO_S5002_IRRF" & sInc & sAP
            sSQL = sSQL & "perRef " & fTpDado(Tipo.alfanumerico, 7, False, 3)
            sSQL = sSQL & "ideDmDev " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "tpPgto " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "dtPgto " & fTpDado(Tipo.data, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_S5003_FGTS_TRAB
        If Not fSeJaExisteColuna("ESO_S5003_FGTS_TRAB", "codLotacaoEstab") Then
            ' 24 columns tested by codLotacaoEstab alone, the largest group outside the two
            ' twenty-set blocks. ESO_S5003_FGTS_TRAB is changed by three blocks in all, guarded by
            ' codLotacaoEstab, indApuracao and tpAcConv.
            sProcesso = "Alterando ESO_S5003_FGTS_TRAB"
            sSQL = "ALTER TABLE ESO_S5003_FGTS_TRAB" & sInc & sAP
            sSQL = sSQL & "codLotacaoEstab " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "LotacEstabTpLotacao " & fTpDado(Tipo.alfanumerico, 2, False, 3)
            sSQL = sSQL & "LotacEstabTpInsc " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "LotacEstabNrInsc " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "tpRegTrab " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "remunSuc " & fTpDado(Tipo.alfanumerico, 1, False, 3)
            sSQL = sSQL & "sucVincTpInscAnt " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "sucVincCnpjEmpregAnt " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "sucVincMatricAnt " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "sucVincDtAdm " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "DSindCategOrig " & fTpDado(Tipo.alfanumerico, 3, False, 3)
            sSQL = sSQL & "DSindTpInsc " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "DSindNrInsc " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "DSindDtAdmOrig " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "DSindMatricOrig " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "TrCedCategOrig " & fTpDado(Tipo.alfanumerico, 3, False, 3)
            sSQL = sSQL & "TrCedCnpjCedent " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "TrCedMatricCed " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "TrCedDtAdmCed " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "indIncid " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "nrProc " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "indIncidE " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "nrProcE " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "nrProcJud " & fTpDado(Tipo.alfanumerico, 50, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_S5013_FGTS_CONTR
        If Not fSeJaExisteColuna("ESO_S5013_FGTS_CONTR", "EstabTpInsc") Then
            ' ESO_S5013_FGTS_CONTR is likewise changed by three blocks, guarded by EstabTpInsc,
            ' indApuracao and tpAcConv.
            sProcesso = "Alterando ESO_S5013_FGTS_CONTR"
            sSQL = "ALTER TABLE ESO_S5013_FGTS_CONTR" & sInc & sAP
            ' EstabTpInsc and IndIncidE pass a size of 5 with numerico2, where every other
            ' numerico2 column in this function passes 0. What fTpDado does with that size is
            ' decided inside fTpDado.
            sSQL = sSQL & "EstabTpInsc " & fTpDado(Tipo.numerico2, 5, False, 3)
            sSQL = sSQL & "EstabNrInsc " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "EstabCodLotacao " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "EstabTpLotacao " & fTpDado(Tipo.alfanumerico, 2, False, 3)
            sSQL = sSQL & "EstabCodLotacTpInsc " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "EstabCodLotacNrInsc " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "IndIncid " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "IndIncidE " & fTpDado(Tipo.numerico2, 5, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'PESSOA_FIS_FUNC
        If Not fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESdescSalVariavel1") Then
            ' PESSOA_FIS_FUNC gets these three 255-character columns here. Further down it also
            ' gets a sAlt change to pffESESAreaAtuacao that repeats on every run.
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sInc & sAP
            sSQL = sSQL & "pffESdescSalVariavel1 " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "pffESdescSalVariavel2" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "pffESdescSalVariavel3" & " " & fTpDado(Tipo.alfanumerico, 255, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_CAD_TRABALHADOR
        If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "tmpResid") Then
            ' 17 columns tested by tmpResid. ESO_CAD_TRABALHADOR is also touched by the
            ' tpInscOrigemTSVDS block and by the sAlt block for areaAtuacaoTSVES.
            sProcesso = "Alterando ESO_CAD_TRABALHADOR"
            sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
            sSQL = sSQL & "tmpResid" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "nmCargo " & fTpDado(Tipo.alfanumerico, 100, False, 3)
            sSQL = sSQL & "CBOCargo " & fTpDado(Tipo.alfanumerico, 10, False, 3)
            sSQL = sSQL & "nmFuncao " & fTpDado(Tipo.alfanumerico, 100, False, 3)
            sSQL = sSQL & "CBOFuncao " & fTpDado(Tipo.alfanumerico, 10, False, 3)
            sSQL = sSQL & "acumCargo " & fTpDado(Tipo.alfanumerico, 1, False, 3)
            sSQL = sSQL & "descSalVariavel1" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "descSalVariavel2" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "descSalVariavel3" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "descCompLocTrab" & " " & fTpDado(Tipo.alfanumerico, 80, False, 3)
            sSQL = sSQL & "horNoturno" & " " & fTpDado(Tipo.alfanumerico, 1, False, 3)
            sSQL = sSQL & "dscJorn1" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "dscJorn2" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "dscJorn3" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "dscJorn4" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "codTreiCap1" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "codTreiCap2" & " " & fTpDado(Tipo.alfanumerico, 255, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'PESSOA_FISICA
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiESEstrTmpResid") Then
            sProcesso = "Alterando PESSOA_FISICA"
            sSQL = "ALTER TABLE PESSOA_FISICA" & sInc & sAP
            sSQL = sSQL & "pfiESEstrTmpResid" & " " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'RGL_HORARIO
        If Not fSeJaExisteColuna("RGL_HORARIO", "ESHorNoturno") Then
            ' RGL_HORARIO is a different table from RGL_HORARIO_DIA_VARIAVEL, whose HorasDia is
            ' changed near the end under the SIS_CONTROLE_SERVICO check. This block runs under its
            ' own column guard instead.
            sProcesso = "Alterando RGL_HORARIO"
            sSQL = "ALTER TABLE RGL_HORARIO" & sInc & sAP
            sSQL = sSQL & "ESHorNoturno" & " " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_CAD_TRABALHADOR
        If Not fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "tpInscOrigemTSVDS") Then
            sProcesso = "Alterando ESO_CAD_TRABALHADOR"
            sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sInc & sAP
            sSQL = sSQL & "tpInscOrigemTSVDS" & " " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'PESSOA_FIS_FUNC
        If fSeJaExisteColuna("PESSOA_FIS_FUNC", "pffESESAreaAtuacao") Then
            ' Same form as the emeNroCA block, sent on every run while pffESESAreaAtuacao exists.
            sProcesso = "Alterando PESSOA_FIS_FUNC"
            sSQL = "ALTER TABLE PESSOA_FIS_FUNC" & sAlt & sAP
            sSQL = sSQL & "pffESESAreaAtuacao " & fTpDado(Tipo.alfanumerico, 255, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_CAD_TRABALHADOR
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "areaAtuacaoTSVES") Then
            ' Also repeated on every run while areaAtuacaoTSVES exists, always setting it to
            ' alphanumeric 255.
            sProcesso = "Alterando ESO_CAD_TRABALHADOR"
            sSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & sAlt & sAP
            sSQL = sSQL & "areaAtuacaoTSVES " & fTpDado(Tipo.alfanumerico, 255, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1200_REMUN
        If Not fSeJaExisteColuna("ESO_S1200_REMUN", "indGuia") Then
            ' indGuia is added as numerico2 to nine tables, each under its own guard:
            ' ESO_S1200_REMUN, ESO_S1210_PAGTO_REND_TRAB, ESO_S1260_MENSAL_COM_PRODUCAO,
            ' ESO_S1270_CAD_TRAB_AVUL_NP, ESO_S1280_INFO_COMPL_PERIODIC,
            ' ESO_S1298_REABERTURA_EVENTO, ESO_S1299_FECHAMENTO_EVENTO, ESO_S2299_REMUN and
            ' ESO_S2399_REMUN.
            sProcesso = "Alterando ESO_S1200_REMUN"
            sSQL = "ALTER TABLE ESO_S1200_REMUN" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1210_PAGTO_REND_TRAB
        If Not fSeJaExisteColuna("ESO_S1210_PAGTO_REND_TRAB", "indGuia") Then
            sProcesso = "Alterando ESO_S1210_PAGTO_REND_TRAB"
            sSQL = "ALTER TABLE ESO_S1210_PAGTO_REND_TRAB" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1260_MENSAL_COM_PRODUCAO
        If Not fSeJaExisteColuna("ESO_S1260_MENSAL_COM_PRODUCAO", "indGuia") Then
            sProcesso = "Alterando ESO_S1260_MENSAL_COM_PRODUCAO"
            sSQL = "ALTER TABLE ESO_S1260_MENSAL_COM_PRODUCAO" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1270_CAD_TRAB_AVUL_NP
        If Not fSeJaExisteColuna("ESO_S1270_CAD_TRAB_AVUL_NP", "indGuia") Then
            sProcesso = "Alterando ESO_S1270_CAD_TRAB_AVUL_NP"
            sSQL = "ALTER TABLE ESO_S1270_CAD_TRAB_AVUL_NP" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1280_INFO_COMPL_PERIODIC
        If Not fSeJaExisteColuna("ESO_S1280_INFO_COMPL_PERIODIC", "indGuia") Then
            sProcesso = "Alterando ESO_S1280_INFO_COMPL_PERIODIC"
            sSQL = "ALTER TABLE ESO_S1280_INFO_COMPL_PERIODIC" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1298_REABERTURA_EVENTO
        If Not fSeJaExisteColuna("ESO_S1298_REABERTURA_EVENTO", "indGuia") Then
            sProcesso = "Alterando ESO_S1298_REABERTURA_EVENTO"
            sSQL = "ALTER TABLE ESO_S1298_REABERTURA_EVENTO" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1299_FECHAMENTO_EVENTO
        If Not fSeJaExisteColuna("ESO_S1299_FECHAMENTO_EVENTO", "indGuia") Then
            sProcesso = "Alterando ESO_S1299_FECHAMENTO_EVENTO"
            sSQL = "ALTER TABLE ESO_S1299_FECHAMENTO_EVENTO" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2299_REMUN
        If Not fSeJaExisteColuna("ESO_S2299_REMUN", "indGuia") Then
            sProcesso = "Alterando ESO_S2299_REMUN"
            sSQL = "ALTER TABLE ESO_S2299_REMUN" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2399_REMUN
        If Not fSeJaExisteColuna("ESO_S2399_REMUN", "indGuia") Then
            sProcesso = "Alterando ESO_S2399_REMUN"
            sSQL = "ALTER TABLE ESO_S2399_REMUN" & sInc & sAP
            sSQL = sSQL & "indGuia " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'CAD_BENEF_PREVIDENCIA
        If Not fSeJaExisteColuna("CAD_BENEF_PREVIDENCIA", "cbpIndSitBenef") Then
            ' Twelve columns tested by cbpIndSitBenef. The first ten match, apart from the cbp
            ' prefix, the names and types of the ten added to ESO_S2410_BENEF_PREVID below. The
            ' last two match the pair added to ESO_S2420_BENEF_PREVID.
            sProcesso = "Alterando CAD_BENEF_PREVIDENCIA"
            sSQL = "ALTER TABLE CAD_BENEF_PREVIDENCIA" & sInc & sAP
            sSQL = sSQL & "cbpIndSitBenef " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "cbpDtPublic" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "cbpSACnpjOrgaoAnt" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "cbpSANrBeneficioAnt" & " " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "cbpSADtTransf" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "cbpSAObservacao" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "cbpMDCpfAnt" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "cbpMDNrBeneficioAnt" & " " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "cbpMDDtAltCpf" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "cbpMDObservacao" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "cbpSUCnpjOrgaoSuc" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "cbpSUNovoCpf" & " " & fTpDado(Tipo.alfanumerico, 20, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2410_BENEF_PREVID
        If Not fSeJaExisteColuna("ESO_S2410_BENEF_PREVID", "IndSitBenef") Then
            sProcesso = "Alterando ESO_S2410_BENEF_PREVID"
            sSQL = "ALTER TABLE ESO_S2410_BENEF_PREVID" & sInc & sAP
            sSQL = sSQL & "IndSitBenef " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "DtPublic" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "SACnpjOrgaoAnt" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "SANrBeneficioAnt" & " " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "SADtTransf" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "SAObservacao" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "MDCpfAnt" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "MDNrBeneficioAnt" & " " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "MDDtAltCpf" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "MDObservacao" & " " & fTpDado(Tipo.alfanumerico, 255, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S2420_BENEF_PREVID
        If Not fSeJaExisteColuna("ESO_S2420_BENEF_PREVID", "SUCnpjOrgaoSuc") Then
            sProcesso = "Alterando ESO_S2420_BENEF_PREVID"
            sSQL = "ALTER TABLE ESO_S2420_BENEF_PREVID" & sInc & sAP
            sSQL = sSQL & "SUCnpjOrgaoSuc " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "SUNovoCpf" & " " & fTpDado(Tipo.alfanumerico, 20, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        'ESO_S5001_BASETRAB
        If Not fSeJaExisteColuna("ESO_S5001_BASETRAB", "infinssdtAcConv") Then
            ' Twelve columns tested by infinssdtAcConv, and qtdDiasTrab, a numerico2, closes the
            ' group with 4. listaDiasTrabInterm here has the same 250-character type as in
            ' ESO_S1200_REMUN and ESO_S2299_REMUN.
            sProcesso = "Alterando ESO_S5001_BASETRAB"
            sSQL = "ALTER TABLE ESO_S5001_BASETRAB" & sInc & sAP
            sSQL = sSQL & "infinssdtAcConv" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "infinsstpAcConv" & " " & fTpDado(Tipo.alfanumerico, 2, False, 3)
            sSQL = sSQL & "infinssdsc" & " " & fTpDado(Tipo.alfanumerico, 255, False, 3)
            sSQL = sSQL & "infinssremumSuc" & " " & fTpDado(Tipo.alfanumerico, 1, False, 3)
            sSQL = sSQL & "SUVAtpInsc" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "SUVAnrInsc" & " " & fTpDado(Tipo.alfanumerico, 20, False, 3)
            sSQL = sSQL & "SUVAmatricAnt" & " " & fTpDado(Tipo.alfanumerico, 50, False, 3)
            sSQL = sSQL & "SUVAdtAdm" & " " & fTpDado(Tipo.data, 0, False, 3)
            sSQL = sSQL & "listaDiasTrabInterm" & " " & fTpDado(Tipo.alfanumerico, 250, False, 3)
            sSQL = sSQL & "codCBO" & " " & fTpDado(Tipo.alfanumerico, 10, False, 3)
            sSQL = sSQL & "natAtividade" & " " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "qtdDiasTrab" & " " & fTpDado(Tipo.numerico2, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S5003_FGTS_TRAB
        If Not fSeJaExisteColuna("ESO_S5003_FGTS_TRAB", "indApuracao") Then
            ' Second ESO_S5003_FGTS_TRAB block: eight columns, of which vrRubr and vrRubrPA use
            ' Tipo.valor.
            sProcesso = "Alterando ESO_S5003_FGTS_TRAB"
            sSQL = "ALTER TABLE ESO_S5003_FGTS_TRAB" & sInc & sAP
            sSQL = sSQL & "indApuracao " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "codCategOrigem" & " " & fTpDado(Tipo.alfanumerico, 30, False, 3)
            sSQL = sSQL & "codRubr" & " " & fTpDado(Tipo.alfanumerico, 30, False, 3)
            sSQL = sSQL & "ideTabRubr" & " " & fTpDado(Tipo.alfanumerico, 8, False, 3)
            sSQL = sSQL & "vrRubr" & " " & fTpDado(Tipo.valor, 0, False, 3)
            sSQL = sSQL & "codRubrPA" & " " & fTpDado(Tipo.alfanumerico, 30, False, 3)
            sSQL = sSQL & "ideTabRubrPA" & " " & fTpDado(Tipo.alfanumerico, 8, False, 3)
            sSQL = sSQL & "vrRubrPA" & " " & fTpDado(Tipo.valor, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S5013_FGTS_CONTR
        If Not fSeJaExisteColuna("ESO_S5013_FGTS_CONTR", "indApuracao") Then
            sProcesso = "Alterando ESO_S5013_FGTS_CONTR"
            sSQL = "ALTER TABLE ESO_S5013_FGTS_CONTR" & sInc & sAP
            sSQL = sSQL & "indApuracao " & fTpDado(Tipo.numerico2, 0, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' Same as the emeNroCA block: repeated on every run while cadDenominacao exists in
        ' ESTAGAT.
        If fSeJaExisteColuna("ESTAGAT", "cadDenominacao") Then
            sProcesso = "Alterando ESTAGAT"
            sSQL = "ALTER TABLE ESTAGAT" & sAlt & sAP
            sSQL = sSQL & "cadDenominacao " & fTpDado(Tipo.alfanumerico, 100, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S1020_TAB_LOTACAO
        If Not fSeJaExisteColuna("ESO_S1020_TAB_LOTACAO", "aliqRat") Then
            ' aliqRat is numerico2, and fap uses Tipo.valor and closes the pair with 4.
            sProcesso = "Alterando ESO_S1020_TAB_LOTACAO"
            sSQL = "ALTER TABLE ESO_S1020_TAB_LOTACAO" & sInc & sAP
            sSQL = sSQL & "aliqRat " & fTpDado(Tipo.numerico2, 0, False, 3)
            sSQL = sSQL & "fap " & fTpDado(Tipo.valor, 0, False, 4)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S5003_FGTS_TRAB
        If Not fSeJaExisteColuna("ESO_S5003_FGTS_TRAB", "tpAcConv") Then
            ' tpAcConv is alphanumeric of length 1 here and in the ESO_S5013_FGTS_CONTR block
            ' below. ESO_S5001_BASETRAB's infinsstpAcConv is alphanumeric of length 2.
            sProcesso = "Alterando ESO_S5003_FGTS_TRAB"
            sSQL = "ALTER TABLE ESO_S5003_FGTS_TRAB" & sInc & sAP
            sSQL = sSQL & "tpAcConv " & fTpDado(Tipo.alfanumerico, 1, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' ESO_S5013_FGTS_CONTR
        If Not fSeJaExisteColuna("ESO_S5013_FGTS_CONTR", "tpAcConv") Then
            sProcesso = "Alterando ESO_S5013_FGTS_CONTR"
            sSQL = "ALTER TABLE ESO_S5013_FGTS_CONTR" & sInc & sAP
            sSQL = sSQL & "tpAcConv " & fTpDado(Tipo.alfanumerico, 1, False, 2)
            sSQL = sSQL & sFP
            Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        End If

        ' Runs on every execution, outside the SIS_CONTROLE_SERVICO check. Repeating it changes
        ' nothing further, because only rows still at 0 are touched. Rows whose rubESIRRF is NULL
        ' do not match = 0 and keep their value. It goes straight to mHdlADO rather than Executa
        ' and does not set sProcesso.
        sSQL = "UPDATE RUBRICA SET rubESIRRF = 9 WHERE rubESIRRF = 0"
        ' For example, rows holding 0, 9 and 3 end up holding 9, 9 and 3. Any error from this call
        ' still reaches Err_Renamed through the On Error set at the top.
        mHdlADO.Execute(sSQL)

        '//------------------------------------------ID RGL_HORARIO_DIA_VARIAVEL
        Dim sTabela As String = ""
        ' sTabela and sCampo1 are filled only when the service row is absent. Otherwise they stay
        ' empty and are not used.
        Dim sCampo1 As String = ""

        ' This check must come before the DELETE and INSERT at the end, which write this row on
        ' every run that reaches them. If it were moved after them, the HorasDia change would
        ' never run. The literal 851 here and in the DELETE must match iAtualizacao.
        sSQL = "Select * FROM SIS_CONTROLE_SERVICO " &
                 "WHERE Versao = '" & gsVersao & "' AND NroServico = 851"
        ' gsVersao is placed between single quotes as is, and only EOF is read. Any row with this
        ' version and number 851 therefore counts as already applied, however many there are.
        rsAux = mHdlADO.Execute(sSQL, , 0)
        ' A second run for the same gsVersao skips the HorasDia change, while every column block
        ' above still repeats its checks.
        If rsAux.EOF Then '                            se o servico NÃO foi aplicado: executa !

            sTabela = "RGL_HORARIO_DIA_VARIAVEL"
            sCampo1 = "HorasDia"

            ' A database without this table skips the change and is still marked as applied at the
            ' end.
            If fSeJaExisteTabela(sTabela) Then


                ' mClasseBD values not listed here leave HorasDia unchanged, and the update is
                ' still marked as applied.
                Select Case mClasseBD
                    ' Access is value 0, and Oracle, SQLServer, PostgreSQL and Sybase follow as 1
                    ' to 4. Each has its own syntax for changing a column type.
                    Case TipoBD.Access
                        sProcesso = "Alterando " & sTabela
                        ' Access gets a floating DOUBLE. The other branches use an exact type with
                        ' 6 decimal places and up to 12 digits before the point. For example, 7.5
                        ' is stored as 7.500000, and the largest value is 999999999999.999999.
                        sSQL = "ALTER TABLE " & sTabela & " ALTER COLUMN  " & sCampo1 & " DOUBLE NULL"
                        ' The sixth argument 100 is passed only in these five HorasDia calls.
                        ' Every other Executa call in this function leaves it out.
                        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress, 100)
                    Case TipoBD.Oracle
                        sProcesso = "Alterando " & sTabela
                        ' Oracle's MODIFY with no NULL clause keeps the column's current
                        ' nullability.
                        sSQL = "ALTER TABLE " & sTabela & " MODIFY  " & sCampo1 & "  NUMBER(18,6)"
                        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress, 100)
                    Case TipoBD.SQLServer
                        sProcesso = "Alterando " & sTabela
                        ' NULL is written out, so after the change the column accepts nulls
                        ' whatever it allowed before.
                        sSQL = "ALTER TABLE " & sTabela & " ALTER COLUMN  " & sCampo1 & "  NUMERIC(18,6) NULL"
                        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress, 100)
                    Case TipoBD.PostgreSQL
                        sProcesso = "Alterando " & sTabela
                        ' No NULL clause here. On PostgreSQL, ALTER COLUMN with TYPE keeps the
                        ' existing NOT NULL setting.
                        sSQL = "ALTER TABLE " & sTabela & " ALTER COLUMN  " & sCampo1 & "  TYPE NUMERIC (18,6) "
                        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress, 100)
                    Case TipoBD.Sybase
                        sProcesso = "Alterando " & sTabela
                        sSQL = "ALTER TABLE " & sTabela & " ALTER  (" & sCampo1 & "  DECIMAL(18,6))"
                        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress, 100)

                End Select

            End If

        End If
        ' Called whether or not the row existed, because rsAux was opened before the If.
        sFechaRecordset769(rsAux)

        '----------------------------------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------------------------------
        ' Apaga registro gerado em caso de pendencia de atualização:
        sSQL = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '" &
                    gsVersao & "' AND NroServico = 851"
        ' Deleting first means a rerun for the same gsVersao leaves one row for update 851 instead
        ' of adding a second one.
        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)
        ' The INSERT has no column list, so its values are taken in table order. The table's
        ' columns must be, in this order, version, update number and date, with no others.
        sSQL = "INSERT INTO SIS_CONTROLE_SERVICO"
        sSQL = sSQL & " VALUES "
        sSQL = sSQL & "("
        ' Quoted exactly as in the SELECT and DELETE, so the stored text is the same value those
        ' statements compare against on the next run.
        sSQL = sSQL & "'" & gsVersao & "'"
        ' Inserted without quotes, so iAtualizacao must stay plain digits even though it is a
        ' String.
        sSQL = sSQL & "," & iAtualizacao
        ' Today is formatted day first and passed with mClasseBD to CR_fFormatDataEdit. Its result
        ' goes unquoted into the VALUES list.
        sSQL = sSQL & "," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        sSQL = sSQL & ")"

        ' sProcesso still holds the label of the last step that set one, since neither the DELETE
        ' nor this INSERT assigns it. An error here is shown with that label and this INSERT.
        Executa(sSQL, sTabAux, iCont, sProcesso, dProgress)

        '-----------------------------------------------------------------------------------------------------------------
        'SETAR Versão
        CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        '------------------------------------------------------------------------------------------------------------------

        fSvcPack851 = ""

' The success path and the No answer in the handler both end here, so the progress window is
' closed in both cases.
Exit_Renamed: 

        CRRotinas.oProg.CR_Termina()

        ' Keeps the success path from falling into the handler below.
        Exit Function '---------------------------------------------------------------TRATAMENTO de ERRO-------------------

' Err() still holds the failing error here, so its number and description are read first, before
' anything else can raise or clear an error.
Err_Renamed: 

        ' sProcesso and sSQL are only reassigned inside each block. An error raised by an
        ' existence check therefore shows the previous step's name and SQL. An error from the
        ' RUBRICA UPDATE shows that SQL with the previous step's name.
        sErroTitulo = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & sProcesso & vbNewLine & sSQL


        ' Yes resumes at the statement after the one that failed. The rest of that step and every
        ' later block still run, and the update is still recorded in SIS_CONTROLE_SERVICO at the
        ' end. No returns the error text and leaves through Exit_Renamed.
        If VB6Methods.MsgBox6(sErroTitulo & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Each failing statement raises its own prompt, so a run with several failures asks
            ' once per failure.
            Resume Next
        End If
        ' Non-empty and starting with the error number in parentheses, so a caller can tell it
        ' from the empty success result.
        fSvcPack851 = sErroTitulo
        ' Resume, rather than GoTo, clears the pending error before leaving through Exit_Renamed,
        ' so CR_Termina runs outside the handler.
        Resume Exit_Renamed
        Resume


    End Function
End Module
