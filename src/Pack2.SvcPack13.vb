' Brings the database schema up to update #13: it creates two encargo tables if they are missing,
' changes or adds columns on several tables, and records the version in DB_VERSAO while a progress
' window shows each step. Statements run one at a time through a single shared block. Each
' statement block stores its SQL in sSQL, pushes a step number and jumps to the
' Instrucao_Authorized label; that block executes the SQL and the dispatcher after it pops the
' number to jump to the next block. The function returns an empty string on success, or a message
' when tablespaces are not supplied or the user stops after an error.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary

Partial Module Pack2

    Public Function fSvcPack13() As String
        ' Holds at most one step number at a time, because every Push is followed by a jump to the
        ' shared execute block and the dispatcher Pops it right away.
        Dim mOrdemInstrucao As New Stack(Of Integer)
        ' Errors from any statement land in the handler, which asks whether to continue, so one
        ' failing ALTER need not stop the rest.
        On Error GoTo fSvcPack13_Err

        Dim i As Short
        Dim sSQL As String = ""
        Dim sMens As String = ""
        Dim sProcesso As String = ""
        Dim mTotTabelas As Double
        Dim sNomeTabela As String = ""
        Dim iPosParentese As Short, iPosTexto As Short
        Dim wAlt As String = ""
        Dim wInc As String = ""
        Dim wAP As String = ""
        Dim wFP As String = ""

        CRRotinas.oProg.CR_iAtivaGlobal = False 'Ativando barra de progresso sem execução de função 
        CRRotinas.oProg.CR_iPermiteInterromper = False
        CRRotinas.oProg.CR_iTituloJanela = "Atualização #13"
        CRRotinas.oProg.CR_iTituloProcesso = "Atualizando tabelas..."

        ' Each executed statement advances the progress by this factor, so after the 3rd statement
        ' the bar is set to 3 * 2 = 6.
        mTotTabelas = 2
        i = 0
        Call CRRotinas.oProg.CR_SetProgresso("Verificação", CShort(mTotTabelas * 1))
        VB6Methods.DoEvents6()

        'Solicita tablespaces
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            ' When mClasseBD is 1 and either tablespace name is blank, the dialog is shown
            ' modally; if it reports failure, the function leaves through Saida, which still
            ' closes the progress window.
            sProcesso = "Solicitação Tablespaces"
            Call SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack13 = "Tablespaces não informadas!"
                GoTo Saida
            End If
        End If

        ' Fills the four SQL fragments that wrap every ALTER below as table name, wAlt or wInc,
        ' wAP, column definition, then wFP.
        Call InicializaVariaveis(wAlt, wInc, wAP, wFP)

        'Correções
        'Criação tabela CES_QL_LOTAC_ENCARGO
        If fSeJaExisteTabela("CES_QL_LOTAC_ENCARGO") = False Then
            sProcesso = "Criando CES_QL_LOTAC_ENCARGO"
            ' Built only when fSeJaExisteTabela reports the table absent, so running the update
            ' again skips the CREATE.
            sSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_LOTAC_ENCARGO ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "CodLotacao " & fTpDado(10, 17, True, 0)
            sSQL = sSQL & "CodEncargo " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "PercEncargo " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo1 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo2 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo3 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_QLPLOTENCARGO "
            sSQL = sSQL & "Primary Key(CodEmpresa, CodLotacao, CodEncargo) "
            ' For mClasseBD 1 the primary key index and the table are placed in the tablespaces
            ' gathered above; other database classes just close the column list.
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            ' Step 1 makes the dispatcher resume at Instrucao_ok; every later block follows the
            ' same pattern with the next number.
            mOrdemInstrucao.Push(1)
            GoTo Instrucao_Authorized
        End If

Instrucao_ok:
        'dependente_sal_familia, dependente_sal_familia_adm
        'dsfCartorio
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        ' The four DEPENDENTE_SAL_FAMILIA column changes run without any existence check, each as
        ' its own statement.
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & wAlt & wAP
        sSQL = sSQL & "dsfCartorio " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(2)
        GoTo Instrucao_Authorized

Instrucao_ok1:
        'dsfNroRegistroDep
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & wAlt & wAP
        sSQL = sSQL & "dsfNroRegistroDep " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(3)
        GoTo Instrucao_Authorized

Instrucao_ok2:
        'dsfNroLivroRegistro
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & wAlt & wAP
        sSQL = sSQL & "dsfNroLivroRegistro " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(4)
        GoTo Instrucao_Authorized

Instrucao_ok3:
        'dsfNroFolhaRegistro
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA"
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA" & wAlt & wAP
        sSQL = sSQL & "dsfNroFolhaRegistro " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(5)
        GoTo Instrucao_Authorized

Instrucao_ok4:
        'dsaCartorio
        If fSeJaExisteColuna("DEPENDENTE_SAL_FAMILIA_ADM", "dsaCartorio") Then
            sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
            sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & wAlt & wAP
            sSQL = sSQL & "dsaCartorio " & fTpDado(10, 70, False, 2)
            sSQL = sSQL & wFP
            mOrdemInstrucao.Push(6)
            GoTo Instrucao_Authorized
        Else
            ' The four DEPENDENTE_SAL_FAMILIA_ADM changes run only when fSeJaExisteColuna reports
            ' dsaCartorio present; otherwise all of them are skipped and flow goes straight to
            ' COMPR_REND_PAGOS.
            GoTo Instrucao_ok8
        End If

Instrucao_ok5:
        'dsaNroRegistroDep
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & wAlt & wAP
        sSQL = sSQL & "dsaNroRegistroDep " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(7)
        GoTo Instrucao_Authorized

Instrucao_ok6:
        'dsaNroLivroRegistro
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & wAlt & wAP
        sSQL = sSQL & "dsaNroLivroRegistro " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(8)
        GoTo Instrucao_Authorized

Instrucao_ok7:
        'dsaNroFolhaRegistro
        sProcesso = "Alterando DEPENDENTE_SAL_FAMILIA_ADM"
        sSQL = "ALTER TABLE DEPENDENTE_SAL_FAMILIA_ADM" & wAlt & wAP
        sSQL = sSQL & "dsaNroFolhaRegistro " & fTpDado(10, 70, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(9)
        GoTo Instrucao_Authorized

Instrucao_ok8:
        'COMPR_REND_PAGOS
        'cprNomeSubGrupo
        sProcesso = "Alterando COMPR_REND_PAGOS"
        sSQL = "ALTER TABLE COMPR_REND_PAGOS" & wAlt & wAP
        sSQL = sSQL & "cprNomeSubGrupo " & fTpDado(10, 120, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(10)
        GoTo Instrucao_Authorized

Instrucao_ok9:
        'Criação tabela CES_QL_FILIAL_ENCARGO
        If fSeJaExisteTabela("CES_QL_FILIAL_ENCARGO") = False Then
            sProcesso = "Criando CES_QL_FILIAL_ENCARGO"
            sSQL = "CREATE " & mTableComplemento & " TABLE CES_QL_FILIAL_ENCARGO ("
            sSQL = sSQL & "CodEmpresa " & fTpDado(10, 3, True, 0)
            sSQL = sSQL & "NroFilial " & fTpDado(3, 0, True, 0)
            sSQL = sSQL & "CodEncargo " & fTpDado(10, 8, True, 0)
            sSQL = sSQL & "PercEncargo " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo1 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo2 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "VlrEncargo3 " & fTpDado(7, 0, False, 0)
            sSQL = sSQL & "Constraint PK_QLPFILENCARGO "
            sSQL = sSQL & "Primary Key(CodEmpresa, NroFilial, CodEncargo) "
            If mClasseBD = 1 Then
                sSQL = sSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                sSQL = sSQL & ") TABLESPACE " & gsTSDADOS
            Else
                sSQL = sSQL & ")"
            End If
            mOrdemInstrucao.Push(11)
            GoTo Instrucao_Authorized
        End If

Instrucao_ok10:
        'RGL_HORARIO
        'Observacao
        If fSeJaExisteColuna("RGL_HORARIO", "Observacao1") = False Then
            sProcesso = "Alterando RGL_HORARIO"
            ' Uses wInc instead of wAlt and adds all six Observacao columns in one statement,
            ' guarded only by the absence of Observacao1.
            sSQL = "ALTER TABLE RGL_HORARIO" & wInc & wAP
            sSQL = sSQL & "Observacao1 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "Observacao2 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "Observacao3 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "Observacao4 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "Observacao5 " & fTpDado(10, 250, False, 3)
            sSQL = sSQL & "Observacao6 " & fTpDado(10, 250, False, 4)
            sSQL = sSQL & wFP
            mOrdemInstrucao.Push(12)
            GoTo Instrucao_Authorized
        End If

Instrucao_ok11:
        'RAIS
        'raiTpAdm - Tipo do trabalhador: Administradores 30 ou 31
        sProcesso = "Alterando RAIS"
        sSQL = "ALTER TABLE RAIS" & wAlt & wAP
        sSQL = sSQL & "raiTpAdm " & fTpDado(10, 2, False, 2)
        sSQL = sSQL & wFP
        mOrdemInstrucao.Push(13)
        GoTo Instrucao_Authorized

Instrucao_ok12:
        'Versão
        sProcesso = "Alterando DB_VERSAO"
        ' Deleting any existing '7750SP13' row before the insert keeps a single version row even
        ' when the update is repeated.
        sSQL = "DELETE FROM DB_VERSAO WHERE dbvVersao = '7750SP13'"
        mOrdemInstrucao.Push(14)
        GoTo Instrucao_Authorized

Instrucao_ok13:
        sSQL = "INSERT INTO DB_VERSAO VALUES("
        ' The current date is formatted as dd/mm/yyyy and then passed through CR_fFormatDataEdit
        ' with mClasseBD, so the literal suits the active database class.
        sSQL = sSQL & "'7750SP13'," & oLib.CR_fFormatDataEdit(VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "") & ")"
        mOrdemInstrucao.Push(15)
        GoTo Instrucao_Authorized

Instrucao_ok14:
        'Final - Setando versão
        Call CRRotinas.oProg.CR_SetProgresso("Setando Versão", 100)
        ' An empty return value tells the caller every step finished.
        fSvcPack13 = ""
Saida:
        Call CRRotinas.oProg.CR_Termina()
        Exit Function

fSvcPack13_Err:
        ' The message gathers the error number, the step being processed and the SQL that was
        ' running, so the user can see which statement failed.
        sMens = "(" & Err.Number & ")-" & Err.Description
        sMens = sMens & vbNewLine & "Processo: " & sProcesso
        sMens = sMens & vbNewLine & sSQL
        If VB6Methods.MsgBox6(sMens & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            ' Resume Next continues at the statement after the one that failed, so a failed
            ' Execute still reaches the progress update and the dispatcher, and the update moves
            ' on.
            Resume Next
        Else
            fSvcPack13 = sMens
            ' The error text becomes the return value and Saida closes the progress window.
            Resume Saida
        End If

Instrucao_Authorized:
        ' Every statement passes through AtualizaPostgres and is then executed on the shared ADO
        ' connection, so this is the only place the schema is changed.
        Call AtualizaPostgres(sSQL)
        mHdlADO.Execute(sSQL)

        'Padroniza Colunas
        If mClasseBD = 0 Then
            ' Only for mClasseBD 0, and only when the executed SQL is a CREATE TABLE, is the new
            ' table's name taken from the statement and passed to sSetPermiteStrNula.
            iPosTexto = InStr(sSQL, "CREATE " & mTableComplemento & " TABLE")
            If iPosTexto Then
                iPosParentese = InStr(sSQL, "(")
                ' The text after the CREATE ... TABLE keywords up to the first "(" is passed on as the table name.
                iPosTexto = iPosTexto + Len("CREATE " & mTableComplemento & " TABLE")
                sNomeTabela = Trim(Mid(sSQL, iPosTexto, iPosParentese - iPosTexto))
                Call sSetPermiteStrNula(sNomeTabela)
            End If
        End If

        ' The counter counts executed statements only; steps skipped by existence checks do not
        ' advance the bar.
        i = i + 1
        iPosTexto = CRRotinas.oProg.CR_SetProgresso(sProcesso, CShort(i * mTotTabelas))
        VB6Methods.DoEvents6()
        GoTo Next_Instrucao

Next_Instrucao:

        'Direcionador
        If mOrdemInstrucao.Count = 0 Then Err.Raise(3)
        ' Each popped number maps to the label after the block that pushed it; an empty stack
        ' raises an error that goes to the handler.
        Select Case mOrdemInstrucao.Pop()
            Case 1 : GoTo Instrucao_ok
            Case 2 : GoTo Instrucao_ok1
            Case 3 : GoTo Instrucao_ok2
            Case 4 : GoTo Instrucao_ok3
            Case 5 : GoTo Instrucao_ok4
            Case 6 : GoTo Instrucao_ok5
            Case 7 : GoTo Instrucao_ok6
            Case 8 : GoTo Instrucao_ok7
            Case 9 : GoTo Instrucao_ok8
            Case 10 : GoTo Instrucao_ok9
            Case 11 : GoTo Instrucao_ok10
            Case 12 : GoTo Instrucao_ok11
            Case 13 : GoTo Instrucao_ok12
            Case 14 : GoTo Instrucao_ok13
            Case 15 : GoTo Instrucao_ok14
            Case Else : Exit Function
        End Select

    End Function
End Module
