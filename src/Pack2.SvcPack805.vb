' Creates three tables if they do not already exist: WEB_CPA_GPS, WEB_CPA_LOCAL and
' WEB_CPA_LOCAL_PESSOA. It updates a progress window held in oProg as it goes. Each creation block
' builds its CREATE statement, pushes the number of the next block onto a stack and jumps to the
' shared ExecutaSql section. That section runs the statement, advances the progress bar and pops
' the stack to jump back. A table that already exists is skipped by falling through to the next
' label, and the function returns an empty string on success or the error text.
Imports VBLibrary

Partial Module Pack2

#Region "805"
    Public Function fSvcPack805() As String
        On Error GoTo TrataErro

        Dim lsSQL As String = ""

        Dim liPosParentese As Short, lIneCR As Short
        Dim lsTabela As String = ""
        Dim lsErro As String = ""
        Dim lsNomeTabela As String = ""
        ' Return-address stack for the GoTo-based subroutine at ExecutaSql. Each block pushes one
        ' value before jumping and ExecutaSql pops it, so it holds at most one entry at a time.
        Dim lExec As New Stack(Of Integer)

        ' Each executed CREATE adds one third, so three executions give 33.33, 66.67 and 100.
        Dim ldPercGer As Double = 100 / 3
        Dim liPerc As Short = 0

        Dim lsInc As String = ""
        Dim lsAlt As String = ""
        Dim lsAP As String = ""
        Dim lsFP As String = ""

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 805"

            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Multiplying by 100 / 100 leaves ldPercGer unchanged, so the bar starts at one third.
        CRRotinas.oProg.CR_SetProgresso("Verificação", ldPercGer * (100 / 100))
        VB6Methods.DoEvents6()

        ' When mClasseBD is 1 the CREATE statements append tablespace clauses, so both names must
        ' be known first. A false gfTSStatus after the modal form ends the function with a message
        ' before any table is touched.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            lsTabela = "Solicitação Tablespaces"
            SPTablespace.Show(1)
            If Not gfTSStatus Then
                fSvcPack805 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(lsAlt, lsInc, lsAP, lsFP)

        'PESSOAS
        If Not fSeJaExisteTabela("WEB_CPA_GPS") Then
            lsTabela = "Criando WEB_CPA_GPS"
            lsSQL = "CREATE " & mTableComplemento & " TABLE WEB_CPA_GPS ("
            lsSQL = lsSQL & "CodEmpLotac " & fTpDado(10, 3, True, 0) 'VARCHAR(3)
            lsSQL = lsSQL & "CodLotacao " & fTpDado(10, 17, True, 0) 'VARCHAR(17)
            lsSQL = lsSQL & "Latitude " & fTpDado(10, 50, True, 0) 'VARCHAR(50)
            lsSQL = lsSQL & "Longitude " & fTpDado(10, 50, True, 0) 'VARCHAR(50)
            lsSQL = lsSQL & "Range " & fTpDado(3, 0, True, 0) 'NUMERO(3,0)
            lsSQL = lsSQL & "Endereco " & fTpDado(10, 255, True, 0) 'VARCHAR(255)
            lsSQL = lsSQL & "Constraint PK_WEBCPAGPS "
            lsSQL = lsSQL & "Primary Key(CodEmpLotac, CodLotacao)"
            ' Only mClasseBD 1 places the primary key index and the table in the chosen
            ' tablespaces; other classes just close the column list.
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            ' Pushing 1 makes ExecutaSql come back to label 1 to check the next table.
            lExec.Push(1)
            GoTo ExecutaSql
        End If

1:
        If Not fSeJaExisteTabela("WEB_CPA_LOCAL") Then
            lsTabela = "Criando WEB_CPA_LOCAL"
            lsSQL = "CREATE " & mTableComplemento & " TABLE WEB_CPA_LOCAL ("
            lsSQL = lsSQL & "CodLocal " & fTpDado(10, 17, True, 0) 'VARCHAR(17)
            lsSQL = lsSQL & "NomeLocal " & fTpDado(10, 100, True, 0) 'VARCHAR(100)
            lsSQL = lsSQL & "Latitude " & fTpDado(10, 50, True, 0) 'VARCHAR(50)
            lsSQL = lsSQL & "Longitude " & fTpDado(10, 50, True, 0) 'VARCHAR(50)
            lsSQL = lsSQL & "Range " & fTpDado(3, 0, True, 0) 'NUMERO(3,0)
            lsSQL = lsSQL & "Endereco " & fTpDado(10, 255, True, 0) 'VARCHAR(255)
            lsSQL = lsSQL & "Constraint PK_WEBLOCAL "
            lsSQL = lsSQL & "Primary Key(CodLocal)"
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            lExec.Push(2)
            GoTo ExecutaSql
        End If

2:
        If Not fSeJaExisteTabela("WEB_CPA_LOCAL_PESSOA") Then
            lsTabela = "Criando WEB_CPA_LOCAL_PESSOA"
            lsSQL = "CREATE " & mTableComplemento & " TABLE WEB_CPA_LOCAL_PESSOA ("
            lsSQL = lsSQL & "CodLocal " & fTpDado(10, 17, True, 0) 'VARCHAR(17)
            lsSQL = lsSQL & "CodPessoa " & fTpDado(4, 0, True, 0) 'NUMERO(4,0)
            lsSQL = lsSQL & "Cracha " & fTpDado(10, 50, True, 0) 'VARCHAR2(50)
            lsSQL = lsSQL & "Constraint PK_WEBLOCALPES "
            lsSQL = lsSQL & "Primary Key(CodLocal, CodPessoa)"
            If mClasseBD = 1 Then
                lsSQL = lsSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                lsSQL = lsSQL & ") TABLESPACE " & gsTSDADOS
            Else
                lsSQL = lsSQL & ")"
            End If
            lExec.Push(3)
        Else
            ' When the last table already exists, nothing is pending and the function ends with
            ' success. Otherwise its CREATE runs with 3 pushed.
            GoTo FimExecuta
        End If
        GoTo ExecutaSql

FimExecuta:
        fSvcPack805 = ""
Termina:
        oProg.CR_Termina()
Exit Function
TrataErro:
        lsErro = "(" & Err.Number & ")-" & Err.Description & vbNewLine _
            & "Processo: " & lsTabela & vbNewLine _
            & lsSQL
        If VB6Methods.MsgBox6(lsErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' Resume Next continues with the line after the failing one. After a failed Execute,
            ' the progress step and the stack pop still run, so the remaining tables are still
            ' checked.
            Resume Next
        End If
        fSvcPack805 = lsErro
        ' Answering No stops the update and returns the error text through Termina, which still
        ' closes the progress window.
        Resume Termina

ExecutaSql:
        AtualizaPostgres(lsSQL)
        mHdlADO.Execute(lsSQL)

        ' For mClasseBD 0, the table name is cut out of the statement, from just after the "CREATE
        ' ... TABLE" prefix up to the first "(". For example, "... TABLE WEB_CPA_LOCAL (" trims to
        ' WEB_CPA_LOCAL.
        If mClasseBD = 0 Then
            lIneCR = InStr(lsSQL, "CREATE " & mTableComplemento & " TABLE")
            If lIneCR <> 0 Then
                liPosParentese = InStr(lsSQL, "(")
                lsNomeTabela = Trim(Mid(lsSQL, lIneCR + Len("CREATE " & mTableComplemento & " TABLE"), liPosParentese - lIneCR - Len("CREATE " & mTableComplemento & " TABLE")))
                ' ===> Adicionando a tabela a lista de permissões.
                sSetPermiteStrNula(lsNomeTabela)
            End If
        End If

        liPerc = liPerc + 1
        lIneCR = CRRotinas.oProg.CR_SetProgresso(lsTabela, liPerc * ldPercGer)
        VB6Methods.DoEvents6()

        ' An empty stack means ExecutaSql was reached without a return point. Raising an error
        ' sends control to TrataErro instead of falling out of the Select.
        If lExec.Count = 0 Then
            Err.Raise(3)
        End If
        ' The popped value picks where to resume: 1 and 2 return to the next table check, and 3
        ' finishes with success.
        Select Case lExec.Pop
            Case 1
                GoTo 1
            Case 2
                GoTo 2
            Case 3
                GoTo FimExecuta
        End Select
    End Function
#End Region

End Module
