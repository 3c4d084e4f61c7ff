' Three functions apply numbered database schema updates, each while showing a progress window.
' Each first asks for tablespaces when mClasseBD is 1 and either tablespace name is blank. It then
' runs a fixed chain of DDL steps, each guarded by a table or column existence check. Every step
' jumps to one shared ExecutaSQL block, and an integer pushed on a Stack tells that block which
' label to return to, so the jumps work like a subroutine call and return. Any error goes to
' TrataErro, which asks the user whether to continue. A function returns "" on success, or else
' the error or tablespace message.
Imports VBLibrary

Partial Module Pack2
    ''' <summary>
    ''' Drops SIS_LIC_CONT when it lacks slcNroLicenca, then creates SIS_LIC_CONT and
    ''' SIS_LIC_CONT_CHAVE when they are absent.
    ''' </summary>
    Public Function fSvcPack796() As String
        ' Holds the code of the label to continue at after ExecutaSQL. Each step pushes one code
        ' just before its GoTo, and ExecutaSQL pops it, so the stack has at most one entry at a
        ' time.
        Dim mRetorno As New Stack(Of Integer)
        ' Set before any other work, so failures in the tablespace dialog and in the DDL all reach
        ' TrataErro.
        On Error GoTo TrataErro
        Dim mSQL As String = ""
        Dim mi1 As Short
        Dim mi2 As Short
        Dim mTabela As String = ""
        Dim mNomeTabela As String = ""
        Dim mMsgErro As String = ""
        Dim miProg As Short
        Dim mr1 As Double
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 796"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' Each executed step sets the bar to miProg * mr1 (100 / 3), so it reads 100 after three
        ' steps. The check below also shows one step.
        mr1 = 100 / 3
        miProg = 0
        oProg.CR_SetProgresso("Verificação", mr1 * 1)
        VB6Methods.DoEvents6()

        '---------------------------------------------------------------------------------
        'VERIFICA SE UTILIZA QUALQUER CLASSE DE BD VIA SQLWAYS
        '---------------------------------------------------------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            ' Naming the stage here makes an error raised by the dialog show "Solicitação
            ' Tablespaces" in TrataErro's message.
            mTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            ' Leaves before any DDL runs. It calls CR_Termina itself because this path skips
            ' TermProc.
            If gfTSStatus = False Then
                fSvcPack796 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' A table without the new column is dropped so that the step at Retorno1 rebuilds it with
        ' slcNroLicenca. Existing rows are not copied, so they are lost.
        If fSeJaExisteColuna("SIS_LIC_CONT", "slcNroLicenca") = False Then
            '---------------------------------------------------------------------------------------------------------------------
            mTabela = "Alterando SIS_LIC_CONT"
            '---------------------------------------------------------------------------------------------------------------------
            mSQL = "DROP TABLE SIS_LIC_CONT"

            ' Code 1 makes ExecutaSQL continue at Retorno1.
            mRetorno.Push(1)
            GoTo ExecutaSQL
        End If

Retorno1:
        ' Reached both after the drop and when the drop was skipped. A table that already has
        ' slcNroLicenca is left as it is.
        If fSeJaExisteTabela("SIS_LIC_CONT") = False Then
            '---------------------------------------------------------------------------------------------------------------------
            mTabela = "Criando SIS_LIC_CONT"
            '---------------------------------------------------------------------------------------------------------------------
            mSQL = "CREATE " & mTableComplemento & " TABLE SIS_LIC_CONT ("
            ' No comma is added between columns, so the separator must come from fTpDado's result.
            ' The third argument is True only on the primary key column.
            mSQL = mSQL & "slcCNPJ " & fTpDado(10, 20, True, 0)
            mSQL = mSQL & "slcRazaoSocial " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "slcTelefoneGeral " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "slcTelefoneContato " & fTpDado(10, 20, False, 0)
            mSQL = mSQL & "slcNomeContato " & fTpDado(10, 70, False, 0)
            mSQL = mSQL & "slcEmailChave " & fTpDado(10, 200, False, 0)
            mSQL = mSQL & "slcStatus " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "slcEnvio " & fTpDado(3, 0, False, 0)
            mSQL = mSQL & "slcVersao " & fTpDado(10, 50, False, 0)
            mSQL = mSQL & "slcDataBloqueio " & fTpDado(8, 0, False, 0)
            mSQL = mSQL & "slcHoraBloqueio " & fTpDado(10, 8, False, 0)
            mSQL = mSQL & "slcCST " & fTpDado(10, 10, False, 0)
            mSQL = mSQL & "slcNroLicenca " & fTpDado(4, 0, False, 0)
            mSQL = mSQL & "Constraint PK_SLC "
            mSQL = mSQL & "Primary Key(slcCNPJ)"
            ' With mClasseBD = 1 the key index goes to gsTSINDEX and the table to gsTSDADOS, with
            ' the closing parenthesis before TABLESPACE. This is why the start of the function
            ' insists on both names.
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mRetorno.Push(2)
            GoTo ExecutaSQL
        End If

Retorno2:
        If fSeJaExisteTabela("SIS_LIC_CONT_CHAVE") = False Then
            '---------------------------------------------------------------------------------------------------------------------
            mTabela = "Criando SIS_LIC_CONT_CHAVE"
            '---------------------------------------------------------------------------------------------------------------------
            mSQL = "CREATE " & mTableComplemento & " TABLE SIS_LIC_CONT_CHAVE ("
            mSQL = mSQL & "slcCNPJ " & fTpDado(10, 20, True, 0)
            mSQL = mSQL & "slcDataGeracao " & fTpDado(8, 0, True, 0)
            mSQL = mSQL & "slcHoraGeracao " & fTpDado(10, 8, True, 0)
            mSQL = mSQL & "slcChave " & fTpDado(10, 250, True, 0)
            mSQL = mSQL & "Constraint PK_SLC_CHAVE "
            ' All four columns form the key, so one CNPJ can hold many rows that differ in date,
            ' time or key.
            mSQL = mSQL & "Primary Key(slcCNPJ,slcDataGeracao,slcHoraGeracao,slcChave)"
            If mClasseBD = 1 Then
                mSQL = mSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                mSQL = mSQL & ") TABLESPACE " & gsTSDADOS
            Else
                mSQL = mSQL & ")"
            End If

            mRetorno.Push(3)
            GoTo ExecutaSQL
        End If

' Reached when code 3 is popped, or by falling through when SIS_LIC_CONT_CHAVE already exists.
Fim:
        fSvcPack796 = ""

' Success and the "No" answer in TrataErro both end here, so the progress window is closed on
' either path.
TermProc:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        ' Combines the error number and text, the stage in mTabela and the SQL that failed, so the
        ' user can judge whether to go on.
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mTabela & vbCrLf & mSQL
        If VB6Methods.MsgBox6(mMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Continues at the statement after the one that failed. For example, if Execute fails,
            ' the rest of ExecutaSQL still counts the step and pops the code, so the chain moves
            ' on to the next step.
            Resume Next
        End If

        fSvcPack796 = mMsgErro

        ' Clears the error state and closes the progress window. The error text is the return
        ' value.
        Resume TermProc

' Shared by all steps: runs mSQL, records nullable string fields for new tables, advances the bar,
' then jumps to the label given by the popped code.
ExecutaSQL:
        AtualizaPostgres(mSQL)

        mHdlADO.Execute(mSQL)

        'REGISTRA CAMPOS QUE PERMITEM NULO NO SQL
        If mClasseBD = 0 Then
            ' Only CREATE statements match. For example, with a 14-character marker at 1 and "("
            ' at 29, Mid starts at 15 and takes 29 - 1 - 14 = 14 characters, and " SIS_LIC_CONT "
            ' trims to SIS_LIC_CONT.
            mi1 = InStr(mSQL, ("CREATE " & mTableComplemento & " TABLE"))
            If mi1 Then
                mi2 = InStr(mSQL, "(")
                mNomeTabela = Trim(Mid(mSQL, mi1 + Len("CREATE " & mTableComplemento & " TABLE"), mi2 - mi1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        'Atualizar Progresso Contador
        miProg = miProg + 1
        ' miProg counts steps that ran, not the step's position, so skipped steps leave the bar
        ' short of 100.
        mi1 = oProg.CR_SetProgresso(mTabela, miProg * mr1)
        VB6Methods.DoEvents6()

        ' Arriving without a pushed code raises error 3, which sends control to TrataErro.
        If mRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' No Case Else exists, so every code pushed above needs a matching Case. A new step needs
        ' a label, a code, a Case and a new divisor for mr1.
        Select Case mRetorno.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Fim
        End Select
    End Function

    ''' <summary>
    ''' Redefines codJornadaDiaVarTFix when it exists. The guard only tests whether the column
    ''' exists, so the ALTER runs again on every call once the column is present.
    ''' </summary>
    Public Function fSvcPack785() As String
        Dim mRetorno As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim mSQL As String = ""
        Dim mi1 As Short
        Dim mi2 As Short
        Dim mTabela As String = ""
        Dim mNomeTabela As String = ""
        Dim mMsgErro As String = ""
        Dim miProg As Short
        Dim mr1 As Double
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 785"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' There is one step, so the bar already reads 100 during the check and stays at 100 after
        ' the ALTER.
        mr1 = 100
        miProg = 0
        oProg.CR_SetProgresso("Verificação", mr1 * 1)
        VB6Methods.DoEvents6()

        '---------------------------------------------------------------------------------
        'VERIFICA SE UTILIZA QUALQUER CLASSE DE BD VIA SQLWAYS
        '---------------------------------------------------------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack785 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        ' Sets mAlt, mInc, mAP and mFP, which every ALTER below is built
        ' from, so it has to run first.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "codJornadaDiaVarTFix") Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mAlt & mAP
            mSQL = mSQL & "codJornadaDiaVarTFix " & fTpDado(10, 250, False, 2)
            mSQL = mSQL & mFP

            ' The only code here leads straight to Fim. A skipped ALTER also falls through to Fim.
            mRetorno.Push(1)
            GoTo ExecutaSQL
        End If

Fim:
        fSvcPack785 = ""

TermProc:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mTabela & vbCrLf & mSQL
        If VB6Methods.MsgBox6(mMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' As in fSvcPack796: a failed ALTER still counts as a step and pops code 1, so the
            ' function ends normally.
            Resume Next
        End If

        fSvcPack785 = mMsgErro

        Resume TermProc

ExecutaSQL:
        AtualizaPostgres(mSQL)

        mHdlADO.Execute(mSQL)

        'REGISTRA CAMPOS QUE PERMITEM NULO NO SQL
        If mClasseBD = 0 Then
            ' Only ALTER statements are built in this function, so this search matches only if
            ' mAlt or mAP contains the CREATE marker text.
            mi1 = InStr(mSQL, ("CREATE " & mTableComplemento & " TABLE"))
            If mi1 Then
                mi2 = InStr(mSQL, "(")
                mNomeTabela = Trim(Mid(mSQL, mi1 + Len("CREATE " & mTableComplemento & " TABLE"), mi2 - mi1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        'Atualizar Progresso Contador
        miProg = miProg + 1
        mi1 = oProg.CR_SetProgresso(mTabela, miProg * mr1)
        VB6Methods.DoEvents6()

        ' Error 3 here means ExecutaSQL was reached without a code. TrataErro reports it.
        If mRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case mRetorno.Pop()
            Case 1
                GoTo Fim
        End Select
    End Function


    ''' <summary>
    ''' Runs eight steps. The first two redefine columns that exist, and the last six add columns to
    ''' ESO_CAD_TRABALHADOR that are missing.
    ''' </summary>
    Public Function fSvcPack786() As String
        Dim mRetorno As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim mSQL As String = ""
        Dim mi1 As Short
        Dim mi2 As Short
        Dim mTabela As String = ""
        Dim mNomeTabela As String = ""
        Dim mMsgErro As String = ""
        Dim miProg As Short
        Dim mr1 As Double
        Dim mInc As String = ""
        Dim mFP As String = ""
        Dim mAlt As String = ""
        Dim mAP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 786"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With
        ' 100 / 8 = 12.5 per executed step. If step 1 is skipped and step 2 runs, the bar shows
        ' 12.5, not 25.
        mr1 = 100 / 8
        miProg = 0
        oProg.CR_SetProgresso("Verificação", mr1 * 1)
        VB6Methods.DoEvents6()

        '---------------------------------------------------------------------------------
        'VERIFICA SE UTILIZA QUALQUER CLASSE DE BD VIA SQLWAYS
        '---------------------------------------------------------------------------------
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack786 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Redefines the column whenever it exists, so this runs on every call.
        If fSeJaExisteColuna("ESO_S1010_TAB_RUBRICA", "ChaveAlteracao") Then
            mTabela = "Alterando ESO_S1010_TAB_RUBRICA"
            mSQL = "ALTER TABLE ESO_S1010_TAB_RUBRICA" & mAlt & mAP
            mSQL = mSQL & "ChaveAlteracao " & fTpDado(10, 250, False, 2)
            mSQL = mSQL & mFP

            mRetorno.Push(1)
            GoTo ExecutaSQL
        End If

Retorno1:
        ' Issues the same ALTER as fSvcPack785, so running both functions applies it twice.
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "codJornadaDiaVarTFix") Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mAlt & mAP
            mSQL = mSQL & "codJornadaDiaVarTFix " & fTpDado(10, 250, False, 2)
            mSQL = mSQL & mFP

            mRetorno.Push(2)
            GoTo ExecutaSQL
        End If

Retorno2:
        ' Guarded by absence, so this add runs only once per database.
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "tpRegTrabCedente") = False Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            ' Adding a column uses mInc as the prefix, whereas redefining an existing one
            ' uses mAlt.
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "tpRegTrabCedente " & fTpDado(3, 0, False, 2)
            mSQL = mSQL & mFP

            mRetorno.Push(3)
            GoTo ExecutaSQL
        End If

Retorno3:
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "tpRegPrevCedente") = False Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "tpRegPrevCedente " & fTpDado(3, 0, False, 2)
            mSQL = mSQL & mFP

            mRetorno.Push(4)
            GoTo ExecutaSQL
        End If

Retorno4:
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "DtEf") = False Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "DtEf " & fTpDado(8, 0, False, 2)
            mSQL = mSQL & mFP

            mRetorno.Push(5)
            GoTo ExecutaSQL
        End If

Retorno5:
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "DscAlt") = False Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "DscAlt " & fTpDado(10, 150, False, 2)
            mSQL = mSQL & mFP

            mRetorno.Push(6)
            GoTo ExecutaSQL
        End If

Retorno6:
        ' Only JustProrr1 is checked, but all four JustProrr columns are added in one statement.
        ' If JustProrr1 exists, none of the other three are added.
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "JustProrr1") = False Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "JustProrr1 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "JustProrr2 " & fTpDado(10, 250, False, 3)
            mSQL = mSQL & "JustProrr3 " & fTpDado(10, 250, False, 3)
            ' The last column passes 4 as fTpDado's fourth argument, while the three before it
            ' pass 3.
            mSQL = mSQL & "JustProrr4 " & fTpDado(10, 249, False, 4)
            mSQL = mSQL & mFP

            mRetorno.Push(7)
            GoTo ExecutaSQL
        End If

Retorno7:
        If fSeJaExisteColuna("ESO_CAD_TRABALHADOR", "mtvAlter") = False Then
            mTabela = "Alterando ESO_CAD_TRABALHADOR"
            mSQL = "ALTER TABLE ESO_CAD_TRABALHADOR" & mInc & mAP
            mSQL = mSQL & "mtvAlter " & fTpDado(3, 0, False, 2)
            mSQL = mSQL & mFP

            ' Code 8 ends the chain at Fim.
            mRetorno.Push(8)
            GoTo ExecutaSQL
        End If

Fim:
        fSvcPack786 = ""

TermProc:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mTabela & vbCrLf & mSQL
        If VB6Methods.MsgBox6(mMsgErro & "!" & "Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Answering Yes after a failed ADD skips that column but still advances the bar and
            ' moves on to the next step.
            Resume Next
        End If

        fSvcPack786 = mMsgErro

        Resume TermProc

ExecutaSQL:
        AtualizaPostgres(mSQL)

        mHdlADO.Execute(mSQL)

        'REGISTRA CAMPOS QUE PERMITEM NULO NO SQL
        If mClasseBD = 0 Then
            ' Every statement built here starts with ALTER TABLE, so this branch registers nothing
            ' unless mInc, mAlt or mAP carries the CREATE marker.
            mi1 = InStr(mSQL, ("CREATE " & mTableComplemento & " TABLE"))
            If mi1 Then
                mi2 = InStr(mSQL, "(")
                mNomeTabela = Trim(Mid(mSQL, mi1 + Len("CREATE " & mTableComplemento & " TABLE"), mi2 - mi1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mNomeTabela)
            End If
        End If

        'Atualizar Progresso Contador
        miProg = miProg + 1
        ' With all eight steps run, 8 × 12.5 = 100.
        mi1 = oProg.CR_SetProgresso(mTabela, miProg * mr1)
        VB6Methods.DoEvents6()

        If mRetorno.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes 1 to 7 resume at the next guard. Code 8 goes to Fim.
        Select Case mRetorno.Pop()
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
                GoTo Fim
        End Select
    End Function
End Module
