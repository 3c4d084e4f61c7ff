' Three numbered database updates (#556, #557 and #677) change tables through mHdlADO, picking the
' SQL for each step by the global mClasseBD and reporting through oProg. Each function copies the
' old subroutine style with a Stack(Of Integer): before jumping to a shared block (run a
' statement, copy a table aside, restore its rows), it pushes a code, and the Retorno label pops
' that code to pick the next step. When mClasseBD = 1 and a tablespace name is empty, the user is
' asked for the names before any change is made. Each function returns an empty string when it
' finishes, or the error text when the user stops after a failure.
Partial Module Pack1

    Public Function fSvcPack556() As String
        ' Holds return codes for the shared blocks below. Each jump into PulaPasso0,
        ' RecriandoTabela1 or RecriandoTabela2 comes after a Push, and Retorno pops the code to
        ' decide where to continue.
        Dim pilha As New Stack(Of Integer)
        ' Any runtime error jumps to TrataErro, including one raised by mHdlADO.Execute or by
        ' Retorno.
        On Error GoTo TrataErro
        Dim sSql      As String = ""
        Dim sProgName As String = ""
        Dim sTableNew As String = ""
        Dim iContador  As Short
        Dim iTotReg   As Double
        Dim sTmp      As String = ""
        Dim iPos1     As Short
        Dim iPos2     As Short
        Dim sMsgErro   As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Inicializa valores do Objeto de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #556"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Atribui valores locais
        iTotReg = 2
        iContador = 0
        ' Progress is iContador * iTotReg. This check reports 2, the first executed step also
        ' reports 2, and the second reports 4.
        oProg.CR_SetProgresso("Verificação", CShort(iTotReg * 1))
        VBLibrary.VB6Methods.DoEvents6()
        ' Both tablespace names go into the CREATE statements when mClasseBD = 1. If either is
        ' empty, SPTablespace is shown modally and gfTSStatus tells whether names were given.
        ' Returning here skips all changes but still closes the progress window.
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            sProgName = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        ' Fills sAlt, sInc, sAP and sFP by reference. They are joined around the column
        ' definitions of the ALTER TABLE statements.
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        sProgName = "Alterando HABILID"
        ' For mClasseBD = 0 the column is changed in place, and code 1 sends Retorno straight to
        ' Desativado1 after PulaPasso0 runs the ALTER.
        If mClasseBD = 0 Then
            sSql = "ALTER TABLE HABILID" & sAlt & sAP
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, False, 2)
            sSql = sSql & sFP
            pilha.Push(1)
            GoTo Executa0
        End If
        ' Other classes take a longer path. RecriandoTabela1 copies HABILID into T_HABILID, and
        ' code 2 returns to Alterando0, which pushes 3 or 4. Both codes lead to Desativado0, which
        ' pushes 5 so that the restore returns to Desativado1.
        sTableNew = "HABILID"
        pilha.Push(2)
        GoTo RecriandoTabela1
Alterando0:
        ' For mClasseBD = 1 the copy step only deleted the rows, so the table still exists and can
        ' be altered. Other classes dropped HABILID there and must recreate it with its full
        ' definition.
        If mClasseBD = 1 Then
            sSql = "ALTER TABLE HABILID" & sAlt & sAP
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, False, 2)
            sSql = sSql & sFP
            pilha.Push(3)
        Else
            sProgName = "Recriando HABILID"
            sSql = "CREATE " & mTableComplemento & " TABLE HABILID ("
            sSql = sSql & "cadCodDetAssunto " & fTpDado(10, 8, True)
            sSql = sSql & "cadDenominacao " & fTpDado(10, 70, False)
            sSql = sSql & "cadReserva " & fTpDado(10, 20, False)
            sSql = sSql & "cadCodNivel " & fTpDado(10, 2, False)
            sSql = sSql & "cadOrigem " & fTpDado(3, 0, False)
            sSql = sSql & "cadCodGrupoFator " & fTpDado(10, 8, False)
            sSql = sSql & "cadDenominacaoGrupo " & fTpDado(10, 70, False)
            sSql = sSql & " CONSTRAINT PK_HABILID"
            sSql = sSql & " PRIMARY KEY (cadCodDetAssunto)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilha.Push(4)
        End If
Executa0:
        GoTo PulaPasso0

Desativado0:
        pilha.Push(5)
        GoTo RecriandoTabela2
Desativado1:
        ' Reached after every step has run, or after the user chose to continue past an error, so
        ' the caller gets an empty string in both cases.
        fSvcPack556 = ""
FimSub:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProgName & vbNewLine & sSql
        ' Yes resumes at the statement after the failing one, so the remaining steps still run. No
        ' stores the message as the result and goes to FimSub to close the progress window.
        If VBLibrary.VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack556 = sMsgErro
        Resume FimSub

PulaPasso0:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        ' Applies only for mClasseBD = 0 and only to a CREATE statement. The text passed to
        ' sSetPermiteStrNula starts after the CREATE prefix and is bounded by the first "(".
        If mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSql, "(")
                ' Example: the prefix starts at 1 with length 13 and the first "(" is at 23. Mid
                ' then copies 23 - 1 - 13 = 9 characters from position 14, such as " HABILID ",
                ' and Trim leaves the table name.
                sTmp = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTmp)
            End If
        End If
        ' Counts only the statements run here; the copy and restore blocks do not advance the
        ' progress.
        iContador = iContador + 1
        iPos1 = oProg.CR_SetProgresso(sProgName, CShort(iContador * iTotReg))
        VBLibrary.VB6Methods.DoEvents6()
        GoTo Retorno

RecriandoTabela2:
        ' SELECT * inserts by position, so the rebuilt HABILID must have the same number and order
        ' of columns as T_HABILID, or the insert fails into TrataErro.
        sSql = "INSERT INTO " & sTableNew & " SELECT * FROM T_" & sTableNew
        mHdlADO.Execute(sSql)
        VBLibrary.VB6Methods.DoEvents6()
        GoTo Retorno

RecriandoTabela1:
        ' mClasseBD = 1 copies with CREATE TABLE AS SELECT and only empties HABILID, keeping its
        ' definition for the ALTER at Alterando0. Other classes copy with SELECT INTO and drop the
        ' original. The block needs no jump because it falls through into Retorno.
        If mClasseBD = 1 Then
            sSql = "CREATE " & mTableComplemento & " TABLE T_" & sTableNew & " AS SELECT * FROM " & sTableNew
            mHdlADO.Execute(sSql)
            mHdlADO.Execute("DELETE FROM " & sTableNew)
        Else
            sSql = "SELECT * INTO T_" & sTableNew & " FROM " & sTableNew
            mHdlADO.Execute(sSql)
            mHdlADO.Execute("DROP TABLE " & sTableNew)
        End If
        VBLibrary.VB6Methods.DoEvents6()

Retorno:
        ' An empty stack means a shared block was reached with no return code pushed. Err.Raise(3)
        ' sends that case to TrataErro instead of leaving the Select with nowhere to go.
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Codes 3 and 4 both continue at Desativado0, so the ALTER path and the CREATE path share
        ' the restore step.
        Select Case pilha.Pop()
            Case 1 : GoTo Desativado1
            Case 2 : GoTo Alterando0
            Case 3 : GoTo Desativado0
            Case 4 : GoTo Desativado0
            Case 5 : GoTo Desativado1
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds DEPENDENTE with the column list below and keeps its rows when mClasseBD is not 0.
    ''' For mClasseBD = 0 it only closes the progress window and returns an empty string.
    ''' </summary>
    Public Function fSvcPack677() As String
        Dim pilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSql      As String = ""
        Dim sProgName As String = ""
        Dim sTableNew As String = ""
        Dim iContador  As Short
        Dim iTotReg   As Double
        Dim sTmp      As String = ""
        Dim iPos1     As Short
        Dim iPos2     As Short
        Dim sMsgErro   As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Inicializa valores do Objeto de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #677"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Atribui valores locais
        iTotReg = 2
        iContador = 0
        ' Reports 2 here. The single CREATE reports 2 again when it runs, since iContador becomes
        ' 1.
        oProg.CR_SetProgresso("Verificação", CShort(iTotReg * 1))
        VBLibrary.VB6Methods.DoEvents6()
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            sProgName = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        sProgName = "Alterando DEPENDENTE"
        ' For nonzero classes, RecriandoTabela2 copies to T_DEPENDENTE and drops the original.
        ' Code 1 leads to Desativado4, which creates the table, and code 2 to Desativado5, which
        ' restores the rows through RecriandoTabela1. Code 3 ends at Desativado6. The two label
        ' names swap roles compared with fSvcPack556.
        If mClasseBD <> 0 Then
            sTableNew = "DEPENDENTE"
            pilha.Push(1)
            GoTo RecriandoTabela2
        Else
            GoTo Desativado6
        End If

Desativado4:
        sProgName = "Recriando DEPENDENTE"
        ' Both branches of RecriandoTabela2 dropped the table, so the full definition is needed
        ' here. The primary key spans depCodPessoa and depNroDepend together.
        sSql = "CREATE " & mTableComplemento & " TABLE DEPENDENTE ("
        sSql = sSql & "depCodPessoa           " & fTpDado(4, 0, True)
        sSql = sSql & "depNroDepend           " & fTpDado(3, 0, True)
        sSql = sSql & "depTipoDepend          " & fTpDado(10, 2, False)
        sSql = sSql & "depNomeDepend          " & fTpDado(10, 70, False)
        sSql = sSql & "depDataNascDep         " & fTpDado(8, 0, False)
        sSql = sSql & "depSexoDepend          " & fTpDado(10, 1, False)
        sSql = sSql & "depTipoBeneficiario    " & fTpDado(10, 2, False)
        sSql = sSql & "depBenefPenJudic       " & fTpDado(3, 0, False)
        sSql = sSql & "depBeneficiario        " & fTpDado(3, 0, False)
        sSql = sSql & "depCPFNumeroDigito     " & fTpDado(10, 15, False)
        sSql = sSql & "depReserva             " & fTpDado(10, 30, False)
        sSql = sSql & "depEstadoCivil         " & fTpDado(10, 2, False)
        sSql = sSql & "depIdPrevind           " & fTpDado(3, 0, False)
        sSql = sSql & "depEstudante           " & fTpDado(3, 0, False)
        sSql = sSql & "depBenefAssMedica      " & fTpDado(3, 0, False)
        sSql = sSql & "depNomeMae             " & fTpDado(10, 70, False)
        sSql = sSql & "depIdSegVida           " & fTpDado(3, 0, False)
        sSql = sSql & "depPercSegVida         " & fTpDado(7, 0, False)
        sSql = sSql & "depDataNascMae         " & fTpDado(8, 0, False)
        sSql = sSql & "depCartAssistMedica    " & fTpDado(10, 20, False)
        sSql = sSql & "depCartAssistOdonto    " & fTpDado(10, 20, False)
        sSql = sSql & "depIdDep1              " & fTpDado(3, 0, False)
        sSql = sSql & "depIdDep2              " & fTpDado(3, 0, False)
        sSql = sSql & "depIdDep3              " & fTpDado(3, 0, False)
        sSql = sSql & "depDINumero            " & fTpDado(10, 20, False)
        sSql = sSql & "depDIDtEmissao         " & fTpDado(8, 0, False)
        sSql = sSql & "depDIOrgaoEmissor      " & fTpDado(10, 10, False)
        sSql = sSql & "depDIEstado            " & fTpDado(10, 2, False)
        sSql = sSql & "depNroCartNacSaude     " & fTpDado(10, 20, False)
        sSql = sSql & "depNroDeclNascVivo     " & fTpDado(10, 20, False)
        sSql = sSql & "depNroRegIdentCivil    " & fTpDado(10, 20, False)
        sSql = sSql & "depDataExcAssMedDirf   " & fTpDado(8, 0, False)
        sSql = sSql & "depESTpDepESocial      " & fTpDado(10, 2, False)
        sSql = sSql & "depESRICOrgaoEmissor   " & fTpDado(10, 30, False)
        sSql = sSql & "depESRICDtExpedicao    " & fTpDado(8, 0, False)
        sSql = sSql & "depIdFalecimento       " & fTpDado(3, 0, False)
        sSql = sSql & "depDtFalecimento       " & fTpDado(8, 0, False)
        sSql = sSql & "depESDepPrevid         " & fTpDado(3, 0, False)
        sSql = sSql & "depESDepPrevidPermanente " & fTpDado(3, 0, False)
        sSql = sSql & "depESDepPrevidIdadeLim   " & fTpDado(3, 0, False)
        sSql = sSql & " CONSTRAINT PK_DEPENDENTE "
        sSql = sSql & " PRIMARY KEY (depCodPessoa,depNroDepend)"
        If (mClasseBD = 1) Then
            sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
            sSql = sSql & ") TABLESPACE " & gsTSDADOS
        Else
            sSql = sSql & ")"
        End If
        pilha.Push(2)
        GoTo PulaPasso0

Desativado5:
        pilha.Push(3)
        GoTo RecriandoTabela1
Desativado6:
        fSvcPack677 = ""
FimSub:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProgName & vbNewLine & sSql
        If VBLibrary.VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack677 = sMsgErro
        Resume FimSub

PulaPasso0:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        If mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSql, "(")
                sTmp = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTmp)
            End If
        End If
        iContador = iContador + 1
        iPos1 = oProg.CR_SetProgresso(sProgName, CShort(iContador * iTotReg))
        VBLibrary.VB6Methods.DoEvents6()
        GoTo Retorno

RecriandoTabela1:
        ' The restore inserts by position, so the columns copied into T_DEPENDENTE must match the
        ' new definition in number and order, or the error goes to TrataErro.
        sSql = "INSERT INTO " & sTableNew & " SELECT * FROM T_" & sTableNew
        mHdlADO.Execute(sSql)
        VBLibrary.VB6Methods.DoEvents6()
        GoTo Retorno

RecriandoTabela2:
        If mClasseBD = 1 Then
            sSql = "CREATE " & mTableComplemento & " TABLE T_" & sTableNew & " AS SELECT * FROM " & sTableNew
            mHdlADO.Execute(sSql)
            ' Unlike in fSvcPack556, the mClasseBD = 1 branch also drops the table, because
            ' Desativado4 recreates it instead of altering it.
            mHdlADO.Execute("DROP TABLE " & sTableNew)
        Else
            sSql = "SELECT * INTO T_" & sTableNew & " FROM " & sTableNew
            mHdlADO.Execute(sSql)
            mHdlADO.Execute("DROP TABLE " & sTableNew)
        End If
        VBLibrary.VB6Methods.DoEvents6()

Retorno:
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        Select Case pilha.Pop()
            Case 1 : GoTo Desativado4
            Case 2 : GoTo Desativado5
            Case 3 : GoTo Desativado6
        End Select
    End Function

    ''' <summary>
    ''' Adds three description columns to CES_CARGO_DESCRICAO and creates CES_CONHECIMENTO, each
    ''' only when it is missing, so a second run executes nothing.
    ''' </summary>
    Public Function fSvcPack557() As String
        Dim pilha As New Stack(Of Integer)
        On Error GoTo TrataErro
        Dim sSql      As String = ""
        Dim sProgName As String = ""
        Dim sTableNew As String = ""
        Dim iContador  As Short
        Dim iTotReg   As Double
        Dim sTmp      As String = ""
        Dim iPos1     As Short
        Dim iPos2     As Short
        Dim sMsgErro   As String = ""
        Dim sInc As String = ""
        Dim sAlt As String = ""
        Dim sAP As String = ""
        Dim sFP As String = ""

        ' Inicializa valores do Objeto de Progresso
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #557"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Atribui valores locais
        iTotReg = 2
        iContador = 0
        ' Progress is 2 here, then 2 and 4 if both steps run. If the columns exist but the table
        ' does not, the CREATE reports 2.
        oProg.CR_SetProgresso("Verificação", CShort(iTotReg * 1))
        VBLibrary.VB6Methods.DoEvents6()
        If (mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "")) Then
            sProgName = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If
        InicializaVariaveis(sAlt, sInc, sAP, sFP)
        ' Only DescrSumaria4 is checked, and when it exists all three columns are taken as
        ' present. Control then drops into Criando0 with an empty stack, which is only popped
        ' after a step runs.
        If fSeJaExisteColuna("CES_CARGO_DESCRICAO", "DescrSumaria4") = False Then
            sProgName = "Alterando CES_CARGO_DESCRICAO"
            sSql = "ALTER TABLE CES_CARGO_DESCRICAO" & sInc & sAP
            ' The fourth fTpDado argument is 3 for the first two columns and 2 for the last one,
            ' the same value that the single-column ALTER in fSvcPack556 passes.
            sSql = sSql & "DescrSumaria4 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrSumaria5 " & fTpDado(10, 250, False, 3)
            sSql = sSql & "DescrSumaria6 " & fTpDado(10, 250, False, 2)
            sSql = sSql & sFP
            pilha.Push(1)
            GoTo Executa0
        End If
Criando0:
        ' When the table already exists, control goes straight to Desativado0. Otherwise code 2 is
        ' pushed and control falls through Executa0 to run the CREATE.
        If fSeJaExisteTabela("CES_CONHECIMENTO") = False Then
            sProgName = "Criando CES_CONHECIMENTO"
            sSql = "CREATE " & mTableComplemento & " TABLE CES_CONHECIMENTO ("
            sSql += "P_EmpCargo " & fTpDado(10, 3, True)
            sSql += "CodCargo " & fTpDado(10, 8, True)
            sSql += "TipoConhecimento " & fTpDado(3, 0, True)
            sSql += "NumeroSequencia " & fTpDado(3, 0, True)
            sSql += "TextoSequencia " & fTpDado(10, 250, False)
            sSql += "Constraint PK_CES_CONHECIM "
            ' Rows are unique only on all four key columns taken together.
            sSql += "Primary Key(P_EmpCargo, CodCargo, TipoConhecimento, NumeroSequencia)"
            If (mClasseBD = 1) Then
                sSql = sSql & " USING INDEX TABLESPACE " & gsTSINDEX
                sSql = sSql & ") TABLESPACE " & gsTSDADOS
            Else
                sSql = sSql & ")"
            End If
            pilha.Push(2)
        Else
            GoTo Desativado0
        End If
Executa0:
        GoTo PulaPasso0

Desativado0:
        fSvcPack557 = ""
FimSub:
        oProg.CR_Termina()
        Exit Function

TrataErro:
        sMsgErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & sProgName & vbNewLine & sSql
        If VBLibrary.VB6Methods.MsgBox6(sMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            Resume Next
        End If
        fSvcPack557 = sMsgErro
        Resume FimSub

PulaPasso0:
        AtualizaPostgres(sSql)
        mHdlADO.Execute(sSql)
        If mClasseBD = 0 Then
            iPos1 = InStr(sSql, "CREATE " & mTableComplemento & " TABLE")
            If iPos1 Then
                iPos2 = InStr(sSql, "(")
                sTmp = Trim(Mid(sSql, iPos1 + Len("CREATE " & mTableComplemento & " TABLE"), iPos2 - iPos1 - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(sTmp)
            End If
        End If
        iContador = iContador + 1
        iPos1 = oProg.CR_SetProgresso(sProgName, CShort(iContador * iTotReg))
        VBLibrary.VB6Methods.DoEvents6()

' Unlike the other functions, PulaPasso0 here has no GoTo and reaches Retorno by falling through.
Retorno:
        If pilha.Count = 0 Then
            Err.Raise(3)
        End If
        ' Code 1 returns to the table check after the ALTER, and code 2 ends the function after
        ' the CREATE.
        Select Case pilha.Pop()
            Case 1 : GoTo Criando0
            Case 2 : GoTo Desativado0
        End Select
    End Function

End Module
