' Brings the database schema up to the 642 level. It first runs a chain of earlier fSvcPack
' functions, then walks 38 numbered steps. Most steps check for a table or column and, only when
' it is missing, build a CREATE TABLE or ALTER TABLE statement, so a second run skips what already
' exists. Each step sets mTitulo and mSql, pushes its own number on Pilha and jumps to ExecutaDML,
' which runs the statement, advances the progress window and pops the number to pick the label to
' go back to. A few steps also fill data or rebuild a table, but only on the pass that just
' created the object. A runtime error jumps to PrivErro, where the user chooses to skip the failed
' statement or stop.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports VBLibrary.VB6Methods

Partial Module Pack1


    ''' <summary>
    ''' Returns "" on success. Otherwise it returns the first non-empty message from a sub-pack, the
    ''' tablespace message, or the formatted error text from PrivErro when the user declines to
    ''' continue. The sub-packs it calls follow the same convention, so callers can chain this one
    ''' the same way.
    ''' </summary>
    Function fSvcPack642() As String
        ' nPosIni and nPosFim are only scratch positions for cutting the table name out of a
        ' CREATE statement in ExecutaDML. mNomeTabela receives that name.
        Dim mSql As String, nPosIni As Short, nPosFim As Short, mNomeTabela As String
        Dim mMsgErro As String, mTitulo As String
        ' Acts as a return address for the shared ExecutaDML block. Each step pushes its own number,
        ' jumps to ExecutaDML, and the number is popped there, so the stack never holds more than one
        ' entry.
        Dim Pilha As Stack(Of Integer) = New Stack(Of Integer)
        ' nCarga counts the statements actually run through ExecutaDML, not the steps checked.
        ' nTotal is the percentage each one is worth.
        Dim nCarga As Short, nTotal As Double
        ' Each ALTER is assembled in a fixed order: "ALTER TABLE <name>", then mInc (or mAlt),
        ' then mAP, then the column definitions, then mFP.
        Dim mInc As String
        Dim mAlt As String
        Dim mAP As String
        Dim mFP As String
        ' mValorAux holds looked-up values during the CPA_AUDITA_ABONO fill: first the grouping
        ' code, then the person code.
        Dim mValorAux As String
        ' In VB.NET one As clause applies to every name in the Dim, so both variables are
        ' Recordset.
        Dim RsRelac1, RsRelac2 As ADODB.Recordset


        ' From here on, a runtime error jumps to PrivErro. This includes errors in the sub-pack
        ' calls, the fill loops and ExecutaDML.
        On Error GoTo PrivErro

        mSql = ""
        mTitulo = ""
        mMsgErro = ""
        mNomeTabela = ""
        mInc = ""
        mAlt = ""
        mAP = ""
        mFP = ""
        mValorAux = ""

        ' The progress window is configured before the first CR_SetProgresso. Every Exit Function
        ' below is preceded by CR_Termina, so the window is closed on each path out.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 642"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' 38 is the number of step numbers pushed on Pilha (1 to 38). Each executed statement adds
        ' 100 / 38 ≈ 2.63 to the bar.
        nTotal = 100 / 38
        nCarga = 0
        ' CShort rounds to the nearest value, so the "Verificação" stage shows CShort(2.63) = 3.
        oProg.CR_SetProgresso("Verificação", CShort(nTotal * 1))
        DoEvents6()


        ' Tablespace names are needed only when mClasseBD = 1, because only that branch appends
        ' USING INDEX TABLESPACE and TABLESPACE to every CREATE. The form is shown only if either
        ' name is still blank.
        If mClasseBD = 1 And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            mTitulo = "Solicitação Tablespaces"
            ' Style 1 shows the form modally. Execution waits until it closes, and only then is
            ' gfTSStatus read. If it is False, the function stops before any change is made.
            SPTablespace.Show(1, Nothing)

            If gfTSStatus = False Then
                fSvcPack642 = "Tablespaces não informadas!"
                oProg.CR_Termina()
                Exit Function
            End If
        End If
        ' mAlt, mInc, mAP and mFP start as "" and are not assigned
        ' anywhere else here. Every ALTER below is built from what this call leaves in them.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)
        ' fSvcPack502 runs before the pause and before the command timeout is changed. A non-empty
        ' result skips everything else through Finaliza.
        fSvcPack642 = fSvcPack502()
        If fSvcPack642 <> "" Then GoTo Finaliza

        ' Waits until Timer6 has advanced by more than 3, across midnight as well. DoEvents6 in
        ' the loop keeps the window repainting and the short sleep keeps it from using the CPU.
        Dim tempoEspera As Object = Timer6()
        Do Until (Timer6() - tempoEspera + 86400) Mod 86400 > 3
            DoEvents6()
            System.Threading.Thread.Sleep(50)
        Loop
        ' With ADO, a CommandTimeout of 0 means commands wait with no time limit, so long DDL or
        ' fills are not cut off.
        mHdlADO.CommandTimeout = 0
        ' Each sub-pack runs only while every earlier one returned "". The first non-empty message
        ' stops the chain, and the GoTo Finaliza below returns it unchanged.
        fSvcPack642 = fSvcPack536()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack542()

        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack550()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack551()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack569()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack577()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack601()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack618()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack663()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack680()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack687()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack718()
        If fSvcPack642 <> "" Then GoTo Finaliza

        ' Only T4Entrada is checked. If it exists, none of the six columns in this ALTER are
        ' added, even if some of the others are missing.
        If Not fSeJaExisteColuna("CPA_IMAGEM_PONTO", "T4Entrada") Then
            mTitulo = "Alterando CPA_IMAGEM_PONTO"
            mSql = "ALTER TABLE CPA_IMAGEM_PONTO" & mInc & mAP
            ' Throughout the steps, the fourth fTpDado argument follows one pattern. It is 0 for
            ' every column inside a CREATE TABLE. It is 2 when an ALTER adds a single column. In a
            ' multi-column ALTER it is 3 for each column but the last and 4 for the last. A new
            ' column must follow the same pattern.
            mSql = mSql & "T4Entrada " & fTpDado(10, 4, False, 3)
            mSql = mSql & "T4Saida " & fTpDado(10, 4, False, 3)
            mSql = mSql & "T5Entrada " & fTpDado(10, 4, False, 3)
            mSql = mSql & "T5Saida " & fTpDado(10, 4, False, 3)
            mSql = mSql & "T6Entrada " & fTpDado(10, 4, False, 3)
            mSql = mSql & "T6Saida " & fTpDado(10, 4, False, 4)
            mSql = mSql & mFP
            ' The pushed number tells ExecutaDML where to return. Here, 1 sends control back to
            ' Retorno1, so the next step's check runs after this ALTER.
            Pilha.Push(1)
            GoTo DMLExecute
        End If
Retorno1:

        ' Unlike the other steps, this one runs when the column already exists, so it repeats on
        ' every run. It uses mAlt in place of mInc.
        If fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Controle") Then
            mTitulo = "Alterando CPA_IMAGEM_PONTO"
            mSql = "ALTER TABLE CPA_IMAGEM_PONTO" & mAlt & mAP
            mSql = mSql & "Controle " & fTpDado(10, 12, False, 2)
            mSql = mSql & mFP
            Pilha.Push(2)
            GoTo DMLExecute
        End If
Retorno2:

        If Not fSeJaExisteTabela("CPA_COMPETENCIA") Then
            mTitulo = "Criando CPA_COMPETENCIA"
            ' mTableComplemento always sits between CREATE and TABLE. ExecutaDML searches for this
            ' exact prefix to pull out the table name, so the text must not change.
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_COMPETENCIA ("
            mSql = mSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSql = mSql & "Competencia " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Sit " & fTpDado(3, 0, False, 0)


            ' This primary key has no named constraint, unlike most tables created here. The same
            ' holds for CPA_REL_MARC.
            mSql = mSql & "Primary Key(CodEmpresa,Competencia)"
            ' When mClasseBD = 1, the primary-key index goes to gsTSINDEX and the table to
            ' gsTSDADOS. Any other class just closes the column list.
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(3)
            GoTo DMLExecute
        Else
            ' When the table already exists, the fill below is skipped. CPA_COMPETENCIA is filled
            ' only on the pass that creates it.
            GoTo Retorno4
        End If
Retorno3:

        mTitulo = "Atualizando CPA_COMPETENCIA"

        ' Each distinct (Competencia, company) pair taken from the marks joined to their external
        ' registration becomes one row. Because the pairs are distinct, no insert repeats the
        ' (CodEmpresa, Competencia) primary key.
        mSql = "select distinct Competencia, mteCodEmpresa  from CPA_IMAGEM_PONTO, MATRICULA_EXTERNA Where CodPessoa = mteCodPessoa"

        RsRelac1 = mHdlADO.Execute(mSql, , 0)
        If Not RsRelac1.EOF Then
            Do Until RsRelac1.EOF

                mSql = "Insert into CPA_COMPETENCIA values ("
                ' Single quotes in the company code are doubled so it stays one SQL literal.
                ' Competencia on the next line is inserted unquoted, as a number, and Sit starts
                ' at 0.
                mSql = mSql & "'" & Replace("" & RsRelac1.Fields("MTECODEMPRESA").Value, "'", "''") & "',"
                mSql = mSql & RsRelac1.Fields("Competencia").Value & ", 0)"

                ' If an insert fails, PrivErro's Yes answer resumes at MoveNext, so the loop goes
                ' on with the next pair.
                mHdlADO.Execute(mSql)
                RsRelac1.MoveNext()

            Loop
        End If

Retorno4:

        ' The reset to 0 below runs only right after the column is added (Case 4 returns to
        ' Retorno5). Existing values are never touched on later runs.
        If Not fSeJaExisteColuna("CPA_OCORRENCIA", "Habilitado") Then
            mTitulo = "Alterando CPA_OCORRENCIA"
            mSql = "ALTER TABLE CPA_OCORRENCIA" & mInc & mAP
            mSql = mSql & "Habilitado " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(4)
            GoTo DMLExecute
        Else
            GoTo Retorno6
        End If
Retorno5:

        ' Sets every existing occurrence row to 0 in the new column. This is reached only through
        ' Case 4 after the ALTER has run.
        mSql = "Update CPA_OCORRENCIA set Habilitado = 0"
        mHdlADO.Execute(mSql)

Retorno6:

        ' Only PagoNeg is checked. Its presence stands for both PagoNeg and PagoPos.
        If Not fSeJaExisteColuna("CPA_BANCO_HORAS", "PagoNeg") Then
            mTitulo = "Alterando CPA_BANCO_HORAS"
            mSql = "ALTER TABLE CPA_BANCO_HORAS " & mInc & mAP
            mSql = mSql & "PagoNeg " & fTpDado(4, 0, False, 3)
            mSql = mSql & "PagoPos " & fTpDado(4, 0, False, 4)
            mSql = mSql & mFP
            Pilha.Push(5)
            GoTo DMLExecute
        End If
Retorno7:

        If Not fSeJaExisteTabela("CPA_PARAMETRO_SIND") Then
            mTitulo = "Criando CPA_PARAMETRO_SIND"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_PARAMETRO_SIND ("
            mSql = mSql & "Codigo " & fTpDado(3, 0, True, 0)
            mSql = mSql & "Sindicato " & fTpDado(10, 3, True, 0)
            mSql = mSql & "Valor " & fTpDado(10, 50, False, 0)

            mSql = mSql & "Constraint PK_CPA_PARAMETRO_SIND "
            mSql = mSql & "Primary Key(Codigo, Sindicato)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(6)
            GoTo DMLExecute
        End If
Retorno8:

        If Not fSeJaExisteTabela("CPA_DIA_PONTE") Then
            mTitulo = "Criando CPA_DIA_PONTE"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_DIA_PONTE ("
            mSql = mSql & "DataPte " & fTpDado(8, 0, True, 0)
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Inicio " & fTpDado(8, 0, True, 0)
            mSql = mSql & "Fim " & fTpDado(8, 0, True, 0)
            mSql = mSql & "Horas " & fTpDado(3, 0, True, 0)
            mSql = mSql & "HorasDebito " & fTpDado(3, 0, True, 0)
            mSql = mSql & "CompetInicio " & fTpDado(4, 0, True, 0)
            mSql = mSql & "IndiceInicio " & fTpDado(3, 0, True, 0)
            mSql = mSql & "CompetFim " & fTpDado(4, 0, True, 0)
            mSql = mSql & "IndiceFim " & fTpDado(3, 0, True, 0)

            mSql = mSql & "Constraint PK_CPA_DIA_PONTE "
            mSql = mSql & "Primary Key(DataPte, CodPessoa)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(7)
            GoTo DMLExecute
        End If
Retorno9:

        ' A CPA_DIA_PONTE without CompetFim has the older layout. If it holds no rows, it is
        ' dropped, and the jump back to Retorno8 recreates it with the full column list. If it has
        ' rows, it is left alone and the code falls through.
        If Not fSeJaExisteColuna("CPA_DIA_PONTE", "CompetFim") Then
            mSql = "select * from CPA_DIA_PONTE"
            RsRelac1 = mHdlADO.Execute(mSql, , 0)

            If RsRelac1.EOF Then
                mHdlADO.Execute("DROP TABLE CPA_DIA_PONTE")
                ' No loop results. After Retorno8 recreates the table, Case 7 returns to Retorno9,
                ' where CompetFim now exists, so this block is skipped the second time.
                GoTo Retorno8
            End If
        End If

        If Not fSeJaExisteTabela("CPA_LOTACAO") Then
            mTitulo = "Criando CPA_LOTACAO"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_LOTACAO ("
            mSql = mSql & "CodEmpresa " & fTpDado(10, 3, True, 0)
            mSql = mSql & "CodEmpLotac " & fTpDado(10, 3, True, 0)
            mSql = mSql & "CodLotacao " & fTpDado(10, 17, True, 0)
            mSql = mSql & "DePara " & fTpDado(10, 3, True, 0)

            mSql = mSql & "Constraint PK_CPA_LOTACAO "
            mSql = mSql & "Primary Key(CodEmpresa, CodEmpLotac, DePara)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(8)
            GoTo DMLExecute
        End If
Retorno10:

        If Not fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Feriado") Then
            mTitulo = "Alterando CPA_IMAGEM_PONTO"
            mSql = "ALTER TABLE CPA_IMAGEM_PONTO" & mInc & mAP
            mSql = mSql & "Feriado " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(9)
            GoTo DMLExecute
        End If
Retorno11:

        If Not fSeJaExisteColuna("CPA_AFD_TR3", "PontoWEB") Then
            mTitulo = "Alterando CPA_AFD_TR3"
            mSql = "ALTER TABLE CPA_AFD_TR3" & mInc & mAP
            mSql = mSql & "PontoWEB " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(10)
            GoTo DMLExecute
        End If
Retorno12:

        If Not fSeJaExisteTabela("WEB_CPA_AFD_TR3") Then
            mTitulo = "Criando WEB_CPA_AFD_TR3"

            mSql = "CREATE " & mTableComplemento & " TABLE  WEB_CPA_AFD_TR3 ("
            mSql = mSql & "Competencia " & fTpDado(4, 0, True, 0)
            mSql = mSql & "NroPIS " & fTpDado(10, 12, True, 0)
            mSql = mSql & "DataMarcacao " & fTpDado(8, 0, True, 0)
            mSql = mSql & "HoraMarcacao " & fTpDado(10, 4, True, 0)
            mSql = mSql & "Desconsidera " & fTpDado(3, 0, False, 0)
            mSql = mSql & "NroFabricaREP " & fTpDado(10, 17, False, 0)
            mSql = mSql & "PontoWEB " & fTpDado(3, 0, False, 0)
            mSql = mSql & "Situacao " & fTpDado(3, 0, False, 0)
            mSql = mSql & "TipoOperacao " & fTpDado(3, 0, False, 0)
            mSql = mSql & "PendenteAprovGestor " & fTpDado(3, 0, False, 0)

            mSql = mSql & "Constraint PK_WAFD_TR3 "
            mSql = mSql & "Primary Key(Competencia,NroPIS,DataMarcacao,HoraMarcacao)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(11)
            GoTo DMLExecute
        End If
Retorno13:

        If Not fSeJaExisteTabela("WEB_CPA_IMAGEM_PONTO") Then
            mTitulo = "Criando WEB_CPA_IMAGEM_PONTO"
            mSql = "CREATE " & mTableComplemento & " TABLE  WEB_CPA_IMAGEM_PONTO ("
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Competencia " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Indice " & fTpDado(3, 0, True, 0)
            mSql = mSql & "DataMarcada " & fTpDado(8, 0, False, 0)
            mSql = mSql & "T1Entrada " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T1Saida " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T2Entrada " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T2Saida " & fTpDado(10, 4, False, 0)
            mSql = mSql & "TEEntrada " & fTpDado(10, 4, False, 0)
            mSql = mSql & "TESaida " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T4Entrada " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T4Saida " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T5Entrada " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T5Saida " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T6Entrada " & fTpDado(10, 4, False, 0)
            mSql = mSql & "T6Saida " & fTpDado(10, 4, False, 0)
            mSql = mSql & "ESAlteradas " & fTpDado(10, 12, False, 0)
            mSql = mSql & "PendenteAprovGestor " & fTpDado(3, 0, False, 0)


            mSql = mSql & "Constraint PK_WIMG_PONTO "
            mSql = mSql & "Primary Key(CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(12)
            GoTo DMLExecute
        End If
Retorno14:


        ' HCPagoPos is the last of the six columns in this ALTER. Its presence stands for all six.
        If Not fSeJaExisteColuna("CPA_BANCO_HORAS", "HCPagoPos") Then
            mTitulo = "Alterando CPA_BANCO_HORAS"
            mSql = "ALTER TABLE CPA_BANCO_HORAS " & mInc & mAP
            mSql = mSql & "HCSaldoNeg " & fTpDado(4, 0, False, 3)
            mSql = mSql & "HCSaldoPos " & fTpDado(4, 0, False, 3)
            mSql = mSql & "HCAtualNeg " & fTpDado(4, 0, False, 3)
            mSql = mSql & "HCAtualPos " & fTpDado(4, 0, False, 3)
            mSql = mSql & "HCPagoNeg " & fTpDado(4, 0, False, 3)
            mSql = mSql & "HCPagoPos " & fTpDado(4, 0, False, 4)
            mSql = mSql & mFP
            Pilha.Push(13)
            GoTo DMLExecute
        End If
Retorno15:


        ' A second sub-pack chain runs between steps 13 and 14. Its first non-empty result ends
        ' the update without running the steps below.
        fSvcPack642 = fSvcPack725()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack729()
        If fSvcPack642 = "" Then fSvcPack642 = fSvcPack855()
        If fSvcPack642 <> "" Then GoTo Finaliza

        If Not fSeJaExisteTabela("CPA_OCORRENCIA_BH") Then
            mTitulo = "Criando CPA_OCORRENCIA_BH"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA_BH ("
            mSql = mSql & "Sindicato " & fTpDado(10, 3, True, 0)
            mSql = mSql & "CodigoOcor " & fTpDado(3, 0, True, 0)
            mSql = mSql & "SindicatoOcor " & fTpDado(10, 3, True, 0)
            mSql = mSql & "TpPessoaOcor " & fTpDado(10, 2, True, 0)
            mSql = mSql & "Quantidade " & fTpDado(3, 0, False, 0)
            mSql = mSql & "Natureza " & fTpDado(3, 0, False, 0)

            mSql = mSql & "Constraint PK_CPA_OCORRENCIA_BH "
            mSql = mSql & "Primary Key(Sindicato,CodigoOcor,SindicatoOcor,TpPessoaOcor)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(14)
            GoTo DMLExecute
        End If
Retorno16:

        ' Pagamento and Desconto are added together. Only the first is checked.
        If Not fSeJaExisteColuna("CPA_OCORRENCIA_BH", "Pagamento") Then
            mTitulo = "Alterando CPA_OCORRENCIA_BH"
            mSql = "ALTER TABLE CPA_OCORRENCIA_BH" & mInc & mAP
            mSql = mSql & "Pagamento " & fTpDado(10, 50, False, 3)
            mSql = mSql & "Desconto " & fTpDado(10, 50, False, 4)
            mSql = mSql & mFP
            Pilha.Push(15)
            GoTo DMLExecute
        End If
Retorno17:

        If Not fSeJaExisteColuna("CPA_OCORRENCIA_BH", "Compensacao") Then
            mTitulo = "Alterando CPA_OCORRENCIA_BH"
            mSql = "ALTER TABLE CPA_OCORRENCIA_BH" & mInc & mAP
            mSql = mSql & "Compensacao " & fTpDado(10, 50, False, 2)
            mSql = mSql & mFP
            Pilha.Push(16)
            GoTo DMLExecute
        End If
Retorno18:

        If Not fSeJaExisteColuna("CPA_HORARIO", "ValorDSR") Then
            mTitulo = "Alterando CPA_HORARIO"
            mSql = "ALTER TABLE CPA_HORARIO" & mInc & mAP
            mSql = mSql & "ValorDSR " & fTpDado(7, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(17)
            GoTo DMLExecute
        End If
Retorno19:


        If Not fSeJaExisteColuna("CPA_OCORRENCIA_DSR", "Proporcional") Then
            mTitulo = "Alterando CPA_OCORRENCIA_DSR"
            mSql = "ALTER TABLE CPA_OCORRENCIA_DSR" & mInc & mAP
            mSql = mSql & "Proporcional " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(18)
            GoTo DMLExecute
        End If
Retorno20:

        If Not fSeJaExisteTabela("CPA_VALORIZACAO_HORAS") Then
            mTitulo = "Criando CPA_VALORIZACAO_HORAS"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_VALORIZACAO_HORAS ("
            mSql = mSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "DataMarcada " & fTpDado(8, 0, True, 0)
            mSql = mSql & "Origem " & fTpDado(3, 0, True, 0)
            mSql = mSql & "HorasOrig " & fTpDado(3, 0, False, 0)
            mSql = mSql & "BancoPOS " & fTpDado(3, 0, False, 0)
            mSql = mSql & "BancoNEG " & fTpDado(3, 0, False, 0)
            mSql = mSql & "Pagamento " & fTpDado(3, 0, False, 0)
            mSql = mSql & "Desconto " & fTpDado(3, 0, False, 0)
            mSql = mSql & "Observacao " & fTpDado(10, 50, False, 0)

            mSql = mSql & "Constraint PK_CPA_VALORIZACAO_HORAS "
            mSql = mSql & "Primary Key(NroEstacao,CodPessoa,DataMarcada,Origem)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(19)
            GoTo DMLExecute
        End If
Retorno21:

        ' ValorCent and the four *Cent columns below are separate steps, each guarded by its own
        ' column. A table that has one group and lacks the other still gets the missing group.
        If Not fSeJaExisteColuna("CPA_VALORIZACAO_HORAS", "ValorCent") Then
            mTitulo = "Alterando CPA_VALORIZACAO_HORAS"
            mSql = "ALTER TABLE CPA_VALORIZACAO_HORAS" & mInc & mAP
            mSql = mSql & "ValorCent " & fTpDado(7, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(20)
            GoTo DMLExecute
        End If
Retorno22:

        If Not fSeJaExisteColuna("CPA_VALORIZACAO_HORAS", "BancoPOSCent") Then
            mTitulo = "Alterando CPA_VALORIZACAO_HORAS"
            mSql = "ALTER TABLE CPA_VALORIZACAO_HORAS" & mInc & mAP
            mSql = mSql & "BancoPOSCent " & fTpDado(7, 0, False, 3)
            mSql = mSql & "BancoNEGCent " & fTpDado(7, 0, False, 3)
            mSql = mSql & "PagamentoCent " & fTpDado(7, 0, False, 3)
            mSql = mSql & "DescontoCent " & fTpDado(7, 0, False, 4)
            mSql = mSql & mFP
            Pilha.Push(21)
            GoTo DMLExecute
        End If
Retorno23:

        If Not fSeJaExisteTabela("CPA_VALORIZACAO_HORAS_SALDO") Then
            mTitulo = "Criando CPA_VALORIZACAO_HORAS_SALDO"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_VALORIZACAO_HORAS_SALDO ("
            mSql = mSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Origem " & fTpDado(3, 0, True, 0)
            mSql = mSql & "Saldo " & fTpDado(3, 0, True, 0)

            mSql = mSql & "Constraint PK_CPA_VALORIZACAO_HORAS_SALDO "
            mSql = mSql & "Primary Key(NroEstacao,CodPessoa,Origem)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(22)
            GoTo DMLExecute
        End If
Retorno24:

        If Not fSeJaExisteColuna("CPA_VALORIZACAO_HORAS_SALDO", "SaldoIni") Then
            mTitulo = "Alterando CPA_VALORIZACAO_HORAS_SALDO"
            mSql = "ALTER TABLE CPA_VALORIZACAO_HORAS_SALDO" & mInc & mAP
            mSql = mSql & "SaldoIni " & fTpDado(7, 0, False, 3)
            mSql = mSql & "SaldoFim " & fTpDado(7, 0, False, 4)
            mSql = mSql & mFP
            Pilha.Push(23)
            GoTo DMLExecute
        End If
Retorno25:

        ' All eight interval columns are added in one statement, and only Interv1Ini is checked.
        If Not fSeJaExisteColuna("CPA_HORARIO_JORNADA", "Interv1Ini") Then
            mTitulo = "Alterando CPA_HORARIO_JORNADA"
            mSql = "ALTER TABLE CPA_HORARIO_JORNADA" & mInc & mAP
            mSql = mSql & "Interv1Ini " & fTpDado(3, 0, False, 3)
            mSql = mSql & "Interv1Fim " & fTpDado(3, 0, False, 3)
            mSql = mSql & "Interv2Ini " & fTpDado(3, 0, False, 3)
            mSql = mSql & "Interv2Fim " & fTpDado(3, 0, False, 3)
            mSql = mSql & "DurInterv1 " & fTpDado(3, 0, False, 3)
            mSql = mSql & "DurInterv2 " & fTpDado(3, 0, False, 3)
            mSql = mSql & "TipoIntervalo1 " & fTpDado(3, 0, False, 3)
            mSql = mSql & "TipoIntervalo2 " & fTpDado(3, 0, False, 4)
            mSql = mSql & mFP
            Pilha.Push(24)
            GoTo DMLExecute
        End If
Retorno26:

        If Not fSeJaExisteColuna("CPA_HORARIO", "IntervaloAdicional") Then
            mTitulo = "Alterando CPA_HORARIO"
            mSql = "ALTER TABLE CPA_HORARIO" & mInc & mAP
            mSql = mSql & "IntervaloAdicional " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(25)
            GoTo DMLExecute
        End If
Retorno27:

        If Not fSeJaExisteColuna("CPA_REL_JORNADA", "Aux1") Then
            mTitulo = "Alterando CPA_REL_JORNADA"
            mSql = "ALTER TABLE CPA_REL_JORNADA" & mInc & mAP
            mSql = mSql & "Aux1 " & fTpDado(10, 5, False, 2)
            mSql = mSql & mFP
            Pilha.Push(26)
            GoTo DMLExecute
        End If
Retorno28:

        If Not fSeJaExisteTabela("CPA_VALORIZACAO_HORAS_COMP") Then
            mTitulo = "Criando CPA_VALORIZACAO_HORAS_COMP"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_VALORIZACAO_HORAS_COMP ("
            mSql = mSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Origem " & fTpDado(3, 0, True, 0)
            mSql = mSql & "Compensacao " & fTpDado(3, 0, False, 0)
            mSql = mSql & "CompensacaoCent " & fTpDado(7, 0, False, 0)
            mSql = mSql & "Observacao " & fTpDado(10, 50, False, 0)

            mSql = mSql & "Constraint PK_CPA_VALORIZACAO_HORAS_COMP "
            mSql = mSql & "Primary Key(NroEstacao,CodPessoa,Origem)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(27)
            GoTo DMLExecute
        End If
Retorno29:

        ' fSvcPack765 runs between steps 27 and 28. A non-empty message ends the update here.
        fSvcPack642 = fSvcPack765()
        If fSvcPack642 <> "" Then GoTo Finaliza

        If Not fSeJaExisteTabela("CPA_REL_JORNADA_TRAB") Then
            mTitulo = "Criando CPA_REL_JORNADA_TRAB"

            mSql = "CREATE " & mTableComplemento & " TABLE  CPA_REL_JORNADA_TRAB ("
            mSql = mSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Competencia " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Indice " & fTpDado(3, 0, True, 0)
            mSql = mSql & "Data " & fTpDado(8, 0, False, 0)
            mSql = mSql & "Trab " & fTpDado(3, 0, False, 0)

            mSql = mSql & "Constraint PK_CPA_REL_JORNADA_TRAB "
            mSql = mSql & "Primary Key(NroEstacao,CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            ' From this step onward the pattern is the same. Each Push value is one less than the
            ' Retorno label that Case sends it to, except 32 and 33. Those two are explained at
            ' the Select Case.
            Pilha.Push(28)
            GoTo DMLExecute
        End If
Retorno30:

        If Not fSeJaExisteColuna("CPA_HORARIO", "DescontaIntervaloTunico") Then
            mTitulo = "Alterando CPA_HORARIO"
            mSql = "ALTER TABLE CPA_HORARIO" & mInc & mAP
            mSql = mSql & "DescontaIntervaloTunico " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(29)
            GoTo DMLExecute
        End If
Retorno31:

        If Not fSeJaExisteColuna("CPA_HORARIO_JORNADA", "TUHorasTrab") Then
            mTitulo = "Alterando CPA_HORARIO_JORNADA"
            mSql = "ALTER TABLE CPA_HORARIO_JORNADA" & mInc & mAP
            mSql = mSql & "TUHorasTrab " & fTpDado(3, 0, False, 3)
            mSql = mSql & "TUInterv " & fTpDado(3, 0, False, 4)
            mSql = mSql & mFP
            Pilha.Push(30)
            GoTo DMLExecute
        End If
Retorno32:

        If Not fSeJaExisteTabela("WEB_CPA_JUST") Then
            mTitulo = "Criando WEB_CPA_JUST"

            mSql = "CREATE " & mTableComplemento & " TABLE  WEB_CPA_JUST ("
            mSql = mSql & "Competencia " & fTpDado(4, 0, True, 0)
            mSql = mSql & "NroPIS " & fTpDado(10, 12, True, 0)
            mSql = mSql & "DataMarcacao " & fTpDado(8, 0, True, 0)
            mSql = mSql & "Justificativa " & fTpDado(3, 0, False, 0)

            mSql = mSql & "Constraint PK_WEB_CPA_JUST "
            mSql = mSql & "Primary Key(Competencia,NroPIS,DataMarcacao)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(31)
            GoTo DMLExecute
        End If
Retorno33:
        ' caaCodPessoa is filled only on the pass that adds it (Case 32 returns to
        ' Retorno34). When the column exists, the fill is skipped.
        If Not fSeJaExisteColuna("CPA_AUDITA_ABONO", "caaCodPessoa") Then
            mTitulo = "Alterando CPA_AUDITA_ABONO"
            mSql = "ALTER TABLE CPA_AUDITA_ABONO" & mInc & mAP
            mSql = mSql & "caaCodPessoa " & fTpDado(4, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(32)
            GoTo DMLExecute
        Else
            GoTo Retorno35
        End If
Retorno34:
        mTitulo = "Atualizando CPA_AUDITA_ABONO"
        ' Groups the audit rows by company, branch, person type and registration. Each group is
        ' resolved to one person code and then updated with a single UPDATE.
        mSql = "SELECT distinct CAACODEMPRESA, CAAFILIAL, CAATPPESSABONADO, CAAMATRICULAABONADO From CPA_AUDITA_ABONO"
        RsRelac1 = mHdlADO.Execute(mSql, , 0)

        If Not RsRelac1.EOF Then
            Do Until RsRelac1.EOF
                ' Two lookups find the person. First, the grouping code for the person type comes
                ' from TIPO_PESSOA. Then that code is combined with company, branch and
                ' registration number in MATRICULA_EXTERNA.
                mSql = "SELECT TPPCODAGRUPMATR FROM TIPO_PESSOA where TPPCODTIPOPESSOA='" & Replace("" & RsRelac1.Fields("CAATPPESSABONADO").Value, "'", "''") & "'"
                RsRelac2 = mHdlADO.Execute(mSql, , 0)
                If Not RsRelac2.EOF Then
                    mValorAux = "" & RsRelac2.Fields("TPPCODAGRUPMATR").Value
                    mSql = "SELECT MTECODPESSOA FROM MATRICULA_EXTERNA"
                    mSql = mSql & " where MTECODEMPRESA='" & Replace("" & RsRelac1.Fields("CAACODEMPRESA").Value, "'", "''") & "'"
                    mSql = mSql & " and MTENROFILIAL=" & RsRelac1.Fields("CAAFILIAL").Value
                    mSql = mSql & " and MTECODAGRUPMATR='" & Replace(mValorAux, "'", "''") & "'"
                    mSql = mSql & " and MTENROMATREXTERNO=" & RsRelac1.Fields("CAAMATRICULAABONADO").Value
                    ' RsRelac2 is reassigned here. If several registrations match, only the first
                    ' row is read below.
                    RsRelac2 = mHdlADO.Execute(mSql, , 0)
                End If
                ' When the TIPO_PESSOA lookup finds nothing, RsRelac2 is still that empty
                ' recordset, so this test fails and the group is left with no person code.
                If Not RsRelac2.EOF Then
                    mValorAux = "" & RsRelac2.Fields("MTECODPESSOA").Value
                    ' The WHERE clause repeats the grouping columns, so every audit row in the
                    ' group receives the same caaCodPessoa.
                    mSql = "Update CPA_AUDITA_ABONO set caaCodPessoa = " & mValorAux
                    mSql = mSql & " where CAACODEMPRESA='" & Replace("" & RsRelac1.Fields("CAACODEMPRESA").Value, "'", "''") & "'"
                    mSql = mSql & " and CAAFILIAL=" & RsRelac1.Fields("CAAFILIAL").Value
                    mSql = mSql & " and CAATPPESSABONADO='" & Replace("" & RsRelac1.Fields("CAATPPESSABONADO").Value, "'", "''") & "'"
                    mSql = mSql & " and CAAMATRICULAABONADO=" & RsRelac1.Fields("CAAMATRICULAABONADO").Value
                    mHdlADO.Execute(mSql)
                End If
                RsRelac1.MoveNext()
            Loop
        End If

' Retorno35 is entered in two ways: by the skip from step 32 when the column already existed, or
' by falling out of the fill loop above.
Retorno35:
        If Not fSeJaExisteColuna("CPA_PESSOA", "Geolocalizacao") Then
            mTitulo = "Alterando CPA_PESSOA"
            mSql = "ALTER TABLE CPA_PESSOA" & mInc & mAP
            mSql = mSql & "Geolocalizacao " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(33)
            GoTo DMLExecute
        End If

' Retorno36 is reached by Case 33 or by falling through when Geolocalizacao already exists.
Retorno36:
        If Not fSeJaExisteColuna("CPA_HORARIO", "MudaFlexFixo") Then
            mTitulo = "Alterando CPA_HORARIO"
            mSql = "ALTER TABLE CPA_HORARIO" & mInc & mAP
            mSql = mSql & "MudaFlexFixo " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(34)
            GoTo DMLExecute
        End If

Retorno37:
        If Not fSeJaExisteColuna("CPA_AFD_TR3", "CodPessoa") Then
            mTitulo = "Alterando CPA_AFD_TR3"
            mSql = "ALTER TABLE CPA_AFD_TR3" & mInc & mAP
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(35)
            GoTo DMLExecute
        End If

Retorno38:
        ' Like CPA_COMPETENCIA, this table's primary key is declared without a constraint name.
        If Not fSeJaExisteTabela("CPA_REL_MARC") Then
            mTitulo = "Criando CPA_REL_MARC"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_REL_MARC ("
            mSql = mSql & "NroEstacao " & fTpDado(4, 0, True, 0)
            mSql = mSql & "CodPessoa " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Competencia " & fTpDado(4, 0, True, 0)
            mSql = mSql & "Indice " & fTpDado(3, 0, True, 0)

            mSql = mSql & "Primary Key(NroEstacao,CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(36)
            GoTo DMLExecute
        End If
Retorno39:
        ' Same structure and key as CPA_OCORRENCIA_BH, with Quantidade but no Natureza column.
        If Not fSeJaExisteTabela("CPA_OCORRENCIA_EMAIL") Then
            mTitulo = "Criando CPA_OCORRENCIA_EMAIL"
            mSql = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA_EMAIL ("
            mSql = mSql & "Sindicato " & fTpDado(10, 3, True, 0)
            mSql = mSql & "CodigoOcor " & fTpDado(3, 0, True, 0)
            mSql = mSql & "SindicatoOcor " & fTpDado(10, 3, True, 0)
            mSql = mSql & "TpPessoaOcor " & fTpDado(10, 2, True, 0)
            mSql = mSql & "Quantidade " & fTpDado(3, 0, False, 0)

            mSql = mSql & "Constraint PK_CPA_OCORRENCIA_EMAIL "
            mSql = mSql & "Primary Key(Sindicato,CodigoOcor,SindicatoOcor,TpPessoaOcor)"
            If mClasseBD = 1 Then
                mSql = mSql & " USING INDEX TABLESPACE " & gsTSINDEX
                mSql = mSql & ") TABLESPACE " & gsTSDADOS
            Else
                mSql = mSql & ")"
            End If
            Pilha.Push(37)
            GoTo DMLExecute
        End If
Retorno40:
        ' This is the last step. It has no GoTo because it falls straight into DMLExecute. Case 38
        ' then ends at FimAtualizacao.
        If Not fSeJaExisteColuna("CPA_HORARIO", "HorCargaReduzida") Then
            mTitulo = "Alterando CPA_HORARIO"
            mSql = "ALTER TABLE CPA_HORARIO" & mInc & mAP
            mSql = mSql & "HorCargaReduzida " & fTpDado(3, 0, False, 2)
            mSql = mSql & mFP
            Pilha.Push(38)
        Else
            GoTo FimAtualizacao
        End If

' Exists so a step can jump past FimAtualizacao, Finaliza and PrivErro to ExecutaDML. The last step
' reaches it by falling through.
DMLExecute:
        GoTo ExecutaDML

' Reached through Case 38 after the last ALTER, or directly when HorCargaReduzida already exists.
' In both cases the result is the success value "".
FimAtualizacao:
        fSvcPack642 = ""
' Shared exit for success, a failed sub-pack and a declined error. The value already in
' fSvcPack642 is what the caller gets.
Finaliza:
        oProg.CR_Termina()
        Exit Function

PrivErro:
        ' The message joins the error number and description, the step title in mTitulo and the
        ' statement in mSql. This lets the user see which step failed.
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mTitulo & vbCrLf & mSql
        ' Yes resumes after the failed statement. A failed Execute in ExecutaDML still pops Pilha and
        ' moves to the next step.
        If MsgBox6(mMsgErro & "!Continua atualização?", vbYesNo, "Confirmação") = vbYes Then Resume Next
        ' When the user answers No, the error text becomes the return value. Resume Finaliza
        ' clears the error state and leaves through CR_Termina.
        fSvcPack642 = mMsgErro
        Resume Finaliza


ExecutaDML:


        ' AtualizaPostgres receives every statement before it is executed, whatever mClasseBD is.
        AtualizaPostgres(mSql)
        mHdlADO.Execute(mSql)

        ' The name is extracted only when mClasseBD = 0 and only for CREATE statements. For an
        ' ALTER, InStr returns 0 and this block is skipped.
        If mClasseBD = 0 Then
            nPosIni = InStr(mSql, "CREATE " & mTableComplemento & " TABLE")
            If nPosIni <> 0 Then
                ' nPosFim is the first "(" in the whole statement. That works because every table
                ' name comes before the column list.
                nPosFim = InStr(mSql, "(")
                ' The start offset and the length are taken from that prefix and the first
                ' "(". Trim drops the extra space in the "TABLE  WEB_..." statements. The search
                ' text must keep matching the prefix.
                mNomeTabela = Trim(Mid(mSql, nPosIni + Len("CREATE " & mTableComplemento & " TABLE"), nPosFim - nPosIni - Len("CREATE " & mTableComplemento & " TABLE")))
                ' The extra parentheses make VB pass the value of the expression. Even a ByRef
                ' parameter in sSetPermiteStrNula cannot change mNomeTabela.
                sSetPermiteStrNula((mNomeTabela))
            End If
        End If

        ' Counted after the statement runs. When a failed Execute is resumed with Yes, it is
        ' counted too.
        nCarga = nCarga + 1

        ' The progress value grows by nTotal (100 / 38) per executed statement. A recreated
        ' CPA_DIA_PONTE is created only once, so the value stays within 100. The return value lands
        ' in nPosIni, which is only reused as a scratch position.
        nPosIni = oProg.CR_SetProgresso(mTitulo, CShort(nCarga * nTotal))
        ' Lets the window repaint after each statement, so progress stays visible during a long
        ' run of DDL.
        DoEvents6()

        ' Reaching ExecutaDML without a pushed step number is routed to PrivErro through Err.Raise.
        If Pilha.Count = 0 Then
            Err.Raise(3)
        End If

        ' Case numbers and label numbers do not line up. Each case returns to the label right
        ' after its own step, except that 3, 4 and 32 return into their fill code. 33 goes to
        ' Retorno36 because Retorno35 is entered only by the skip from step 32. A new
        ' step needs a new number, a Push, and a Case here.
        Select Case Pilha.Pop()
            Case 1
                GoTo Retorno1
            Case 2
                GoTo Retorno2
            Case 3
                GoTo Retorno3
            Case 4
                GoTo Retorno5
            Case 5
                GoTo Retorno7
            Case 6
                GoTo Retorno8
            Case 7
                GoTo Retorno9
            Case 8
                GoTo Retorno10
            Case 9
                GoTo Retorno11
            Case 10
                GoTo Retorno12
            Case 11
                GoTo Retorno13
            Case 12
                GoTo Retorno14
            Case 13
                GoTo Retorno15
            Case 14
                GoTo Retorno16
            Case 15
                GoTo Retorno17
            Case 16
                GoTo Retorno18
            Case 17
                GoTo Retorno19
            Case 18
                GoTo Retorno20
            Case 19
                GoTo Retorno21
            Case 20
                GoTo Retorno22
            Case 21
                GoTo Retorno23
            Case 22
                GoTo Retorno24
            Case 23
                GoTo Retorno25
            Case 24
                GoTo Retorno26
            Case 25
                GoTo Retorno27
            Case 26
                GoTo Retorno28
            Case 27
                GoTo Retorno29
            Case 28
                GoTo Retorno30
            Case 29
                GoTo Retorno31
            Case 30
                GoTo Retorno32
            Case 31
                GoTo Retorno33
            Case 32
                GoTo Retorno34
            Case 33
                GoTo Retorno36
            Case 34
                GoTo Retorno37
            Case 35
                GoTo Retorno38
            Case 36
                GoTo Retorno39
            Case 37
                GoTo Retorno40
            Case 38
                ' Case 38 ends the step chain. It is the only case that leaves through
                ' FimAtualizacao instead of a Retorno label.
                GoTo FimAtualizacao
        End Select

    End Function

End Module
