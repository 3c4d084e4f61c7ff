' Applies database update #861. When mClasseBD is 1 it first requires both tablespace names, then
' replaces menu 10004 in WEB_MENU_PORTAL and re-creates its WEB_MENU_PORTAL_CONFIG rows, one per
' EMPRESA company, before recording service 861 in SIS_CONTROLE_SERVICO. Every statement goes
' through Executa, which shares the step counter, step label and progress values. Any error jumps
' to TrataErro, where the user may resume or stop; both paths end at Finaliza, which closes the
' recordset and the progress window. An empty return means success; otherwise the result holds the
' message.
Partial Module Pack2

    Public Function fSvcPack861() As String
        On Error GoTo TrataErro

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Declaração das variáveis

        Dim mSql As String = "", mTabAux As String = ""
        Dim mPassoProc As String = ""
        Dim mCont As Short
        Dim mTabela As String = ""
        Dim mAP As String = "", mAlt As String = "", mFP As String = "", mInc As String = ""
        Dim mRsTmp As ADODB.Recordset
        Dim mAdoError As String = ""

        Dim mPerc As Double

        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização #861"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        mCont = 0

        ' Progress is split into six equal steps of about 16.67 each; only the first step and the
        ' final 100 are reported here.
        mPerc = 100 / 6
        oProg.CR_SetProgresso("Verificação", mPerc * 1)

        VBLibrary.VB6Methods.DoEvents6()

        ' Verifica se foram passadas as tablespaces
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mPassoProc = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                fSvcPack861 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If

        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        '' Alterações na estrutura

        mTabela = "WEB_MENU_PORTAL"
        If Not fSeJaExisteTabela(mTabela) Then
            fSvcPack861 = "Tabela " + mTabela + " não existe! "
            GoTo Finaliza
        End If

        '' Deleta o menu antigo
        mSql = "delete from " & mTabela & " where wmpcodmenu = 10004;"
        Call Executa(mSql, mTabAux, mCont, mPassoProc, mPerc, 300)

        '' Insere os dados do menu
        mSql = "insert into " & mTabela & "(wmpcodmenu, wmpNome) values(10004,'Relatórios da Equipe') ;"
        Call Executa(mSql, mTabAux, mCont, mPassoProc, mPerc, 300)


        '' Alterações na estrutura

        mTabela = "WEB_MENU_PORTAL_CONFIG"
        If Not fSeJaExisteTabela(mTabela) Then
            fSvcPack861 = "Tabela " + mTabela + " não existe! "
            GoTo Finaliza
        End If

        Dim eRs() As String = {}
        Dim i As Short
        Dim v As Object = Nothing

        '' Deleta o menu antigo
        If fSeJaExisteTabela(mTabela) Then
            mSql = "SELECT empCodEmpresa FROM EMPRESA"
            i = 0
            mRsTmp = mHdlADO.Execute(mSql, , 0)
            Do While Not mRsTmp.EOF
                ' The array grows by one slot per company row; with no companies it stays empty,
                ' and no config rows are inserted.
                ReDim Preserve eRs(i)
                eRs(i) = mRsTmp.Fields("empCodEmpresa").Value
                i = i + 1
                mRsTmp.MoveNext()
            Loop

            mSql = ""
            mSql = "delete from " & mTabela & " where wmcCodMenu = 10004;"
            Call Executa(mSql, mTabAux, mCont, mPassoProc, mPerc, 300)

            '' Insere os dados do menu
            For Each v In eRs
                ' Single quotes in the company code are doubled so the SQL literal stays valid,
                ' e.g. O'B becomes O''B.
                mSql = "INSERT INTO " & mTabela & "(wmcCodEmp,wmcCodMenu,wmcExibe) VALUES('" & Replace(v, "'", "''") & "', 10004, 2)"
                Call Executa(mSql, mTabAux, mCont, mPassoProc, mPerc, 300)
            Next

        End If


        '' Finaliza versão: Debitando o serviço da especificação
        mSql = "DELETE FROM SIS_CONTROLE_SERVICO WHERE Versao = '7770' AND NroServico = 861"
        Call Executa(mSql, mTabAux, mCont, mPassoProc, mPerc, 0)

        '' Finaliza versão: Debitando o serviço da especificação
        mSql = "INSERT INTO SIS_CONTROLE_SERVICO"
        mSql = mSql + " VALUES "
        mSql = mSql + "("
        mSql = mSql + "'" & "7770" & "'"
        mSql = mSql + "," & 861
        ' The date is rendered by CR_fFormatDataEdit according to the database class in mClasseBD.
        mSql = mSql + "," & oLib.CR_fFormatDataEdit(VBLibrary.VB6Methods.Format6(Today, "dd/mm/yyyy", 0, 0), mClasseBD, "")
        mSql = mSql + ")"
        Call Executa(mSql, mTabAux, mCont, mPassoProc, mPerc, 0)

        oProg.CR_SetProgresso("Setando Versão", 100)

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Limpa o ambiente
        fSvcPack861 = ""

Finaliza:
        sFechaRecordset769(mRsTmp)
        oProg.CR_Termina()
        Exit Function

TrataErro:
        mAdoError = "(" & Err().Number & ")-" & Err().Description & vbNewLine & "Processo: " & mPassoProc & vbNewLine & mSql
        ' Yes resumes at the statement after the failing one, so later steps still run; No returns
        ' the error text through Finaliza.
        If VBLibrary.VB6Methods.MsgBox6(mAdoError & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        fSvcPack861 = mAdoError
        Resume Finaliza

    End Function



End Module
