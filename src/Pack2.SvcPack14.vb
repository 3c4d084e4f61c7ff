' Runs schema update 14. It redefines the name and content columns of the four PARAMETRO tables
' and four columns of DEPENDENTE_SAL_FAMILIA_ADM, adds missing columns to several person and
' benefit tables, then replaces the 7750SP14 row in DB_VERSAO. Each step builds its statement in
' stSQL, pushes its own return-label number on stl and jumps to EnvioSQL, which runs the
' statement, moves the progress bar and pops the number to jump back, in the manner of
' GoSub/Return. Runtime errors go to TrataErro, where the user either skips the failing step or
' aborts. The result is an empty string on success and a message otherwise.
Imports VBLibrary

Partial Module Pack2

    Function fSvcPack14() As String

        ' Holds the label number that RetornoDesvio jumps back to. Each push is followed by
        ' exactly one pop, so the stack never holds more than one entry between steps.
        Dim stl As New Stack(Of Integer) 'var p/ desvio
        ' Every error below, including one raised by RetornoDesvio, lands in TrataErro. That
        ' includes failures from the tablespace form and from the SQL execution.
        On Error GoTo TrataErro
        Dim stSQL As String = "", stProc As String = ""
        Dim shVar As Short, dbPercent As Double
        Dim stTabela As String = ""
        Dim shPos As Short, shPos1 As Short
        Dim stErro As String = "", stInc As String = "", stAlt As String = "", stAP As String = "", stFP As String = ""

        ' Sets up the progress window. Interruption is disabled, so the sequence of statements
        ' cannot be cut short from the window.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #14"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed statement adds 2 to the bar through shVar * dbPercent. For example, the
        ' tenth executed statement shows 20. Skipped steps add nothing, and the final step jumps
        ' straight to 100.
        dbPercent = 2
        shVar = 0
        oProg.CR_SetProgresso("Verificação", dbPercent * 1)
        VB6Methods.DoEvents6()
        'valida tablespaces se Oracle antes de executar comandos
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            stProc = "Solicitação Tablespaces"
            ' Shown modally, so gfTSStatus is read only after the form closes. If it is false, the
            ' update stops with a message and no statement is executed.
            My.Forms.SPTablespace.Show(1, Nothing)
            If Not gfTSStatus Then
                fSvcPack14 = "Tablespaces não informadas!"
                GoTo Sair
            End If
        End If

        ' In this function, stAlt goes in front of changes to existing columns and
        ' stInc goes in front of new columns.
        InicializaVariaveis(stAlt, stInc, stAP, stFP)

        ' Existing columns use stAlt. The name column gets fTpDado(10, 70, ...) and the content
        ' column gets fTpDado(10, 250, ...), and the same pair is repeated for each of the four
        ' PARAMETRO tables.
        stProc = "Alterando PARAMETRO_GLOBAL"
        stSQL = "ALTER TABLE PARAMETRO_GLOBAL" & stAlt & stAP
        stSQL = stSQL & "parGloNomeParametro " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        ' The number pushed must match the label right after the GoTo. A new step needs a new
        ' label, a new Case in RetornoDesvio and renumbering, or control returns to the wrong
        ' place.
        stl.Push(1)
        GoTo EnvioSQL
Retorno1:
        stProc = "Alterando PARAMETRO_GLOBAL"
        stSQL = "ALTER TABLE PARAMETRO_GLOBAL" & stAlt & stAP
        stSQL = stSQL & "parGloConteudoParam " & fTpDado(10, 250, False, 2)
        stSQL = stSQL & stFP
        stl.Push(2)
        GoTo EnvioSQL
Retorno2:
        stProc = "Alterando PARAMETRO_EMPRESA"
        stSQL = "ALTER TABLE PARAMETRO_EMPRESA" & stAlt & stAP
        stSQL = stSQL & "parEmpNomeParametro " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        stl.Push(3)
        GoTo EnvioSQL
Retorno3:
        stProc = "Alterando PARAMETRO_EMPRESA"
        stSQL = "ALTER TABLE PARAMETRO_EMPRESA" & stAlt & stAP
        stSQL = stSQL & "parEmpConteudoParam " & fTpDado(10, 250, False, 2)
        stSQL = stSQL & stFP
        stl.Push(4)
        GoTo EnvioSQL
Retorno4:
        stProc = "Alterando PARAMETRO_FILIAL"
        stSQL = "ALTER TABLE PARAMETRO_FILIAL" & stAlt & stAP
        stSQL = stSQL & "parFilNomeParametro " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        stl.Push(5)
        GoTo EnvioSQL
Retorno5:
        stProc = "Alterando PARAMETRO_FILIAL"
        stSQL = "ALTER TABLE PARAMETRO_FILIAL" & stAlt & stAP
        stSQL = stSQL & "parFilConteudoParam " & fTpDado(10, 250, False, 2)
        stSQL = stSQL & stFP
        stl.Push(6)
        GoTo EnvioSQL
Retorno6:
        stProc = "Alterando PARAMETRO_GRPS"
        stSQL = "ALTER TABLE PARAMETRO_GRPS" & stAlt & stAP
        stSQL = stSQL & "parGrpNomeParametro " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        stl.Push(7)
        GoTo EnvioSQL
Retorno7:
        stProc = "Alterando PARAMETRO_GRPS"
        stSQL = "ALTER TABLE PARAMETRO_GRPS" & stAlt & stAP
        stSQL = stSQL & "parGrpConteudoParametro " & fTpDado(10, 250, False, 2)
        stSQL = stSQL & stFP
        stl.Push(8)
        GoTo EnvioSQL
Retorno8:
        ' New columns use stInc and are added only when fSeJaExisteColuna reports them absent.
        ' Otherwise nothing is pushed and control falls through to the next label, so a rerun
        ' skips columns already created.
        If Not fSeJaExisteColuna("EXAME_MEDICO_PESSOA", "expDataVecto") Then
            stProc = "Alterando EXAME_MEDICO_PESSOA"
            stSQL = "ALTER TABLE EXAME_MEDICO_PESSOA" & stInc & stAP
            stSQL = stSQL & "expDataVecto " & fTpDado(8, 0, False, 2)
            stSQL = stSQL & stFP
            stl.Push(9)
            GoTo EnvioSQL
        End If
Retorno9:
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiNroCartNacSaude") Then
            stProc = "Alterando PESSOA_FISICA"
            stSQL = "ALTER TABLE PESSOA_FISICA" & stInc & stAP
            stSQL = stSQL & "pfiNroCartNacSaude " & fTpDado(10, 20, False, 2)
            stSQL = stSQL & stFP
            stl.Push(10)
            GoTo EnvioSQL
        End If
Retorno10:
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiNroDeclNascVivo") Then
            stProc = "Alterando PESSOA_FISICA"
            stSQL = "ALTER TABLE PESSOA_FISICA" & stInc & stAP
            stSQL = stSQL & "pfiNroDeclNascVivo " & fTpDado(10, 20, False, 2)
            stSQL = stSQL & stFP
            stl.Push(11)
            GoTo EnvioSQL
        End If
Retorno11:
        If Not fSeJaExisteColuna("PESSOA_FISICA", "pfiNroRegIdentCivil") Then
            stProc = "Alterando PESSOA_FISICA"
            stSQL = "ALTER TABLE PESSOA_FISICA" & stInc & stAP
            stSQL = stSQL & "pfiNroRegIdentCivil " & fTpDado(10, 20, False, 2)
            stSQL = stSQL & stFP
            stl.Push(12)
            GoTo EnvioSQL
        End If
Retorno12:
        If Not fSeJaExisteColuna("DEPENDENTE", "depNroCartNacSaude") Then
            stProc = "Alterando DEPENDENTE"
            stSQL = "ALTER TABLE DEPENDENTE" & stInc & stAP
            stSQL = stSQL & "depNroCartNacSaude " & fTpDado(10, 20, False, 2)
            stSQL = stSQL & stFP
            stl.Push(13)
            GoTo EnvioSQL
        End If
Retorno13:
        If Not fSeJaExisteColuna("DEPENDENTE", "depNroDeclNascVivo") Then
            stProc = "Alterando DEPENDENTE"
            stSQL = "ALTER TABLE DEPENDENTE" & stInc & stAP
            stSQL = stSQL & "depNroDeclNascVivo " & fTpDado(10, 20, False, 2)
            stSQL = stSQL & stFP
            stl.Push(14)
            GoTo EnvioSQL
        End If
Retorno14:
        If Not fSeJaExisteColuna("DEPENDENTE", "depNroRegIdentCivil") Then
            stProc = "Alterando DEPENDENTE"
            stSQL = "ALTER TABLE DEPENDENTE" & stInc & stAP
            stSQL = stSQL & "depNroRegIdentCivil " & fTpDado(10, 20, False, 2)
            stSQL = stSQL & stFP
            stl.Push(15)
            GoTo EnvioSQL
        End If
Retorno15:
        ' The four DEPENDENTE_SAL_FAMILIA_ADM alterations form one chain gated by dsaCartorio
        ' existing. If it is absent, all four are skipped by jumping to Retorno19. Steps 16 to 18
        ' are reached only by returning from the previous step.
        If fSeJaExisteColuna("DEPENDENTE_SAL_FAMILIA_ADM", "dsaCartorio") Then
            stProc = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
            stSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & stAlt & stAP
            stSQL = stSQL & "dsaCartorio " & fTpDado(10, 70, False, 2)
            stSQL = stSQL & stFP
            stl.Push(16)
            GoTo EnvioSQL
        Else
            GoTo Retorno19
        End If
Retorno16:
        stProc = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        stSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & stAlt & stAP
        stSQL = stSQL & "dsaNroRegistroDep " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        stl.Push(17)
        GoTo EnvioSQL
Retorno17:
        stProc = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        stSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & stAlt & stAP
        stSQL = stSQL & "dsaNroLivroRegistro " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        stl.Push(18)
        GoTo EnvioSQL
Retorno18:
        stProc = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        stSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & stAlt & stAP
        stSQL = stSQL & "dsaNroFolhaRegistro " & fTpDado(10, 70, False, 2)
        stSQL = stSQL & stFP
        stl.Push(19)
        GoTo EnvioSQL
Retorno19:
        If Not fSeJaExisteColuna("BNF_HIST_INDIV", "bhiNroFaixaEsp") Then
            stProc = "Alterando BNF_HIST_INDIV"
            stSQL = "ALTER TABLE BNF_HIST_INDIV" & stInc & stAP
            stSQL = stSQL & "bhiNroFaixaEsp " & fTpDado(3, 0, False, 2)
            stSQL = stSQL & stFP
            stl.Push(20)
            GoTo EnvioSQL
        End If
Retorno20:
        If Not fSeJaExisteColuna("BNF_HIST_INDIV", "bhiTipoBeneficiario") Then
            stProc = "Alterando BNF_HIST_INDIV"
            stSQL = "ALTER TABLE BNF_HIST_INDIV" & stInc & stAP
            stSQL = stSQL & "bhiTipoBeneficiario " & fTpDado(10, 2, False, 2)
            stSQL = stSQL & stFP
            stl.Push(21)
            GoTo EnvioSQL
        End If
Retorno21:
        If Not fSeJaExisteColuna("BNF_HIST_INDIV", "bhiEnquadramento") Then
            stProc = "Alterando BNF_HIST_INDIV"
            stSQL = "ALTER TABLE BNF_HIST_INDIV" & stInc & stAP
            stSQL = stSQL & "bhiEnquadramento " & fTpDado(3, 0, False, 2)
            stSQL = stSQL & stFP
            stl.Push(22)
            GoTo EnvioSQL
        End If
Retorno22:
        stProc = "Alterando DB_VERSAO"
        ' Deleting the version row before inserting it keeps a rerun from leaving two 7750SP14
        ' rows.
        stSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7750SP14'"
        stl.Push(23)
        GoTo EnvioSQL
Retorno23:
        stSQL = "INSERT INTO DB_VERSAO VALUES("
        ' Today is formatted as day/month/year and passed with mClasseBD to CR_fFormatDataEdit,
        ' which yields the date literal placed in the VALUES list.
        stSQL = stSQL & "'7750SP14'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        stl.Push(24)
        GoTo EnvioSQL
Retorno24:
        oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty result is how the caller tells that the update finished. Any other text is an
        ' error or abort message.
        fSvcPack14 = ""
' Both the normal end and the abort paths pass here, so the progress window is closed before
' returning.
Sair:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' The message combines the error number, its description, the step name in stProc and the
        ' statement text that was being run.
        stErro = "(" & Err.Number & ")-" & Err.Description & Chr(13) & Chr(10) & "Processo: " & stProc & Chr(13) & Chr(10) & stSQL
        ' On Yes, Resume Next continues with the statement after the one that failed. A failed
        ' Execute then still advances the progress bar and returns through RetornoDesvio, so only
        ' that step is skipped.
        If VB6Methods.MsgBox6(stErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        ' On No, the error text becomes the result and Resume Sair ends the update without running
        ' the remaining steps.
        fSvcPack14 = stErro
        Resume Sair

        ' Final SQL
EnvioSQL:
        ' Each statement goes to AtualizaPostgres first and is then executed on mHdlADO. If the
        ' first call fails and the user continues, the Execute still runs.
        AtualizaPostgres(stSQL)
        mHdlADO.Execute(stSQL)
        ' For database class 0, a statement containing "CREATE <mTableComplemento> TABLE" has its
        ' table name cut out from just after that phrase up to the first "(". For example, "...
        ' TABLE FOO (" gives "FOO", which is then passed to sSetPermiteStrNula.
        If mClasseBD = 0 Then
            shPos = InStr(stSQL, "CREATE " & mTableComplemento & " TABLE")
            If shPos Then
                shPos1 = InStr(stSQL, "(")
                stTabela = Trim(Mid(stSQL, shPos + Len("CREATE " & mTableComplemento & " TABLE"), shPos1 - shPos - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(stTabela)
            End If
        End If
        ' shVar counts executed statements and drives the percentage passed to CR_SetProgresso.
        shVar = shVar + 1
        shPos = oProg.CR_SetProgresso(stProc, (shVar * dbPercent))
        VB6Methods.DoEvents6()
        GoTo RetornoDesvio

RetornoDesvio:
        ' An empty stack means no step is waiting to be returned to. Error 3 is raised so that
        ' this case goes through TrataErro.
        If stl.Count = 0 Then
            Err.Raise(3)
        End If
        ' Pops the number pushed by the last step and jumps to the matching RetornoN label, which
        ' resumes the sequence.
        Select Case stl.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno4
            Case 5
                GoTo Retorno5
            Case 6
                GoTo Retorno6
            Case 7
                GoTo Retorno7
            Case 8
                GoTo Retorno8
            Case 9
                GoTo Retorno9
            Case 10
                GoTo Retorno10
            Case 11
                GoTo Retorno11
            Case 12
                GoTo Retorno12
            Case 13
                GoTo Retorno13
            Case 14
                GoTo Retorno14
            Case 15
                GoTo Retorno15
            Case 16
                GoTo Retorno16
            Case 17
                GoTo Retorno17
            Case 18
                GoTo Retorno18
            Case 19
                GoTo Retorno19
            Case 20
                GoTo Retorno20
            Case 21
                GoTo Retorno21
            Case 22
                GoTo Retorno22
            Case 23
                GoTo Retorno23
            Case 24
                GoTo Retorno24
        End Select
    End Function

End Module
