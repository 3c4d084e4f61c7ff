' Creates nine tables, three each for the ADTO13, DEPEND and BENEF request groups in base, WEB_
' and HIST_ forms, and then runs two further update steps in turn. For each table, fSvcPack789
' asks fSeJaExisteTabela whether it exists. If it is missing, the method builds a CREATE statement
' from fTpDado fragments, pushes a resume number on a stack and jumps to the shared vExecuta
' block. That block runs the statement, moves the progress bar and pops the number to jump back to
' the next check. A single handler, vErro, covers every step and lets the user go on or stop.
Option Strict Off
Option Explicit On

Imports VBLibrary.VB6Methods

Partial Module Pack2
    ' Database classes: eAccess guards the Access-only sSetPermiteStrNula (Access, 0).
    Private Enum eTipoBanco
        eAccess = 0
        ''' <summary>
        ''' eOracle enables the tablespace prompt at the start and the tablespace clauses in every
        ''' CREATE; any other value only gets a closing parenthesis.
        ''' </summary>
        eOracle = 1
    End Enum

    ''' <summary>
    ''' Returns "" when every step succeeds. It returns a message when the tablespaces are not
    ''' supplied, when the user stops after an error, or when fSvcPack790 or fSvcPack809 returns
    ''' one. A table is created only when fSeJaExisteTabela reports it missing, so running this
    ''' again after a partial failure creates only what is still absent.
    ''' </summary>
    Public Function fSvcPack789() As String

        ' Holds the number of the check to resume after vExecuta. Each Push is followed at once by
        ' GoTo vExecuta, which pops once, so the stack holds at most one entry; numbers 1 to 9
        ' lead to labels vTRY0 to vTRY8.
        Dim lReIniciando As New Stack(Of Integer)

        ' From here on, any runtime error jumps to vErro, including one that propagates out of a
        ' called routine. The handler reports vProcesso and vSQL as they stand at that moment.
        On Error GoTo vErro

        Dim vSQL As String = ""
        ' These Int16 variables receive InStr results, which Option Strict Off narrows implicitly;
        ' this holds while positions stay within 32,767.
        Dim vPosIni As Int16, vPosFim As Int16
        Dim vProcesso As String = ""
        Dim vTabAncora As String = ""
        Dim vErrMsg As String = ""
        ' vProgresso is one table's share of the bar, and vPasso counts the tables actually
        ' created in this run.
        Dim vProgresso As Double, vPasso As Int16
        Dim vTabelaAtual As String = ""

        ' Sets up the progress window before any work. It is closed with CR_Termina at Final and
        ' on the early tablespace return, which are the only ways out.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 789"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' Nine tables share the bar, so each is worth 100 / 9 ≈ 11.11. The first call below
        ' already shows CShort(11.11) = 11 before any table is checked.
        vProgresso = 100 / 9
        vPasso = 0
        oProg.CR_SetProgresso("Verificação", CShort(vProgresso * 1))
        DoEvents6()
        ' On Oracle, both tablespace names must be known because every CREATE appends them. If
        ' either is blank, the tablespace form is shown with style 1 (the modal style), and
        ' gfTSStatus afterwards tells whether names were supplied.
        If mClasseBD = eTipoBanco.eOracle And (gsTSDADOS = "" Or gsTSINDEX = "") Then
            vProcesso = "Solicitação Tablespaces"
            SPTablespace.Show(1, Nothing)
            If gfTSStatus = False Then
                ' This return comes before any table is created and bypasses Final, so it closes the
                ' progress window itself.
                oProg.CR_Termina()
                Return "Tablespaces não informadas!"
            End If
        End If

        If mClasseBD = eTipoBanco.eOracle Then

        End If

        ' The name is kept in vTabelaAtual so that the CREATE, the constraint name PK_<table> and
        ' the progress text all use the same value.
        vTabelaAtual = "REM_SOLICITACAO_ADTO13"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            ' vExecuta later searches for exactly "CREATE " & mTableComplemento & " TABLE". The
            ' prefix built here must keep that spelling, or the Access step cannot find the table
            ' name.
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            ' No comma is written between columns, so each fTpDado fragment is relied on to carry
            ' its own separator before the next name or the Constraint clause. In every table
            ' here, the True third argument goes only to the primary-key columns.
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "DataInclusao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "CodPessoaAdto13 " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprovacao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "PercentualAdto13 " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "Justificativa1 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa2 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa3 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa4 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "DataPagamento " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
            ' On Oracle, the key index goes to gsTSINDEX inside the constraint and the table goes
            ' to gsTSDADOS after the closing parenthesis, giving "... Primary Key(CodEmpresa,
            ' NroSolicitacao) USING INDEX TABLESPACE <index> ) TABLESPACE <data>".
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            ' Pushing 1 makes vExecuta jump back to vTRY0, the next check. In general, the block
            ' that pushes n resumes at vTRY(n-1), right after itself.
            lReIniciando.Push(1)
            GoTo vExecuta
        End If
' Reached either by falling through when the previous table already exists or by the jump back
' from vExecuta after creating it.
vTRY0:
        ' Same columns and key as REM_SOLICITACAO_ADTO13, under the WEB_ name.
        vTabelaAtual = "WEB_REM_SOLICITACAO_ADTO13"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "DataInclusao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "CodPessoaAdto13 " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprovacao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "PercentualAdto13 " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "Justificativa1 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa2 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa3 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa4 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "DataPagamento " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(2)
            GoTo vExecuta
        End If
vTRY1:
        ' In this history form, NroSolic is added to the key and placed first, so rows may share a
        ' CodEmpresa and NroSolicitacao pair when NroSolic differs. It drops DataInclusao, adds
        ' CodPessoaRequis and DataEnvio, and uses DataAprov instead of DataAprovacao.
        vTabelaAtual = "HIST_WEB_REM_SOLIC_ADTO13"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolic " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "CodPessoaAdto13 " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodPessoaRequis " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataEnvio " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "PercentualAdto13 " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprov " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Justificativa1 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa2 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa3 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa4 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "DataPagamento " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(NroSolic, CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(3)
            GoTo vExecuta
        End If
vTRY2:
        ' The key is again (CodEmpresa, NroSolicitacao), so NroDepend is an ordinary column and
        ' each request number holds a single row. DocAnexo is a single text of up to 250
        ' characters.
        vTabelaAtual = "SOLICITACAO_DEPEND"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "DataInclusao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "CodPessoaDepend " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "NroDepend " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "TipoDepend " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "NomeDepend " & fTpDado(eTpDado.eString, 70)
            vSQL = vSQL & "DataNascDep " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "SexoDepend " & fTpDado(eTpDado.eString, 1)
            vSQL = vSQL & "EstadoCivil " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "NomeMae " & fTpDado(eTpDado.eString, 70)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprovacao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "DocAnexo " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(4)
            GoTo vExecuta
        End If
vTRY3:
        ' WEB_ copy of SOLICITACAO_DEPEND, with identical columns and key.
        vTabelaAtual = "WEB_SOLICITACAO_DEPEND"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "DataInclusao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "CodPessoaDepend " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "NroDepend " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "TipoDepend " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "NomeDepend " & fTpDado(eTpDado.eString, 70)
            vSQL = vSQL & "DataNascDep " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "SexoDepend " & fTpDado(eTpDado.eString, 1)
            vSQL = vSQL & "EstadoCivil " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "NomeMae " & fTpDado(eTpDado.eString, 70)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprovacao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "DocAnexo " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(5)
            GoTo vExecuta
        End If
vTRY4:
        ' Keyed like the other HIST_ tables on (NroSolic, CodEmpresa, NroSolicitacao). It replaces
        ' DataInclusao, CodAprovador, DataAprovacao and DocAnexo with CodPessoaRequis,
        ' CodPessoaAprov, DataAprov and DataEnvio.
        vTabelaAtual = "HIST_WEB_SOLIC_DEPEND"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolic " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "CodPessoaDepend " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "NroDepend " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "TipoDepend " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "NomeDepend " & fTpDado(eTpDado.eString, 70)
            vSQL = vSQL & "DataNascDep " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "SexoDepend " & fTpDado(eTpDado.eString, 1)
            vSQL = vSQL & "EstadoCivil " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "NomeMae " & fTpDado(eTpDado.eString, 70)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodPessoaRequis " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "CodPessoaAprov " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprov " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "DataEnvio " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(NroSolic, CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(6)
            GoTo vExecuta
        End If
vTRY5:
        ' The benefit and plan codes are 8-character strings, and NroDependente is not in the key,
        ' so with (CodEmpresa, NroSolicitacao) each request number again holds one row.
        vTabelaAtual = "SOLICITACAO_BENEF"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "DataInclusao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "CodPessoa " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "NroDependente " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodBeneficio " & fTpDado(eTpDado.eString, 8)
            vSQL = vSQL & "CodPlano " & fTpDado(eTpDado.eString, 8)
            vSQL = vSQL & "NroFaixa " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "TipoBeneficiario " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "Enquadramento " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "Justificativa1 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa2 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa3 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa4 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprovacao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(7)
            GoTo vExecuta
        End If
vTRY6:
        ' WEB_ copy of SOLICITACAO_BENEF, with the same columns and key.
        vTabelaAtual = "WEB_SOLICITACAO_BENEF"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "DataInclusao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "CodPessoa " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "NroDependente " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodBeneficio " & fTpDado(eTpDado.eString, 8)
            vSQL = vSQL & "CodPlano " & fTpDado(eTpDado.eString, 8)
            vSQL = vSQL & "NroFaixa " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "TipoBeneficiario " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "Enquadramento " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "Justificativa1 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa2 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa3 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa4 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "CodAprovador " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprovacao " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            lReIniciando.Push(8)
            GoTo vExecuta
        End If
vTRY7:
        ' Uses the same NroSolic-first key as the other HIST_ tables. It has CodPessoaAprov,
        ' DataAprov and DataEnvio in place of CodAprovador and DataAprovacao, and no DataInclusao.
        vTabelaAtual = "HIST_WEB_SOLIC_BENEF"
        If Not fSeJaExisteTabela(vTabelaAtual) Then
            vProcesso = "Criando " & vTabelaAtual
            vSQL = "CREATE " & mTableComplemento & " TABLE " & vTabelaAtual & "("
            vSQL = vSQL & "CodEmpresa " & fTpDado(eTpDado.eString, 3, True)
            vSQL = vSQL & "NroSolic " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "NroSolicitacao " & fTpDado(eTpDado.eInteger, 0, True)
            vSQL = vSQL & "CodPessoa " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "NroDependente " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodBeneficio " & fTpDado(eTpDado.eString, 8)
            vSQL = vSQL & "CodPlano " & fTpDado(eTpDado.eString, 8)
            vSQL = vSQL & "NroFaixa " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "TipoBeneficiario " & fTpDado(eTpDado.eString, 2)
            vSQL = vSQL & "Enquadramento " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "OrigemSolicitacao " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "CodSolicitante " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "Justificativa1 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa2 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa3 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "Justificativa4 " & fTpDado(eTpDado.eString, 250)
            vSQL = vSQL & "CodPessoaAprov " & fTpDado(eTpDado.eInteger)
            vSQL = vSQL & "DataAprov " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "DataEnvio " & fTpDado(eTpDado.eDate)
            vSQL = vSQL & "Status " & fTpDado(eTpDado.eSmallInt)
            vSQL = vSQL & "Constraint PK_" & vTabelaAtual & " "
            vSQL = vSQL & "Primary Key(NroSolic, CodEmpresa, NroSolicitacao)"
            If mClasseBD = eTipoBanco.eOracle Then
                vSQL = vSQL & " USING INDEX TABLESPACE " & gsTSINDEX
                vSQL = vSQL & ") TABLESPACE " & gsTSDADOS
            Else
                vSQL = vSQL & ")"
            End If
            ' Pushing 9 resumes at vTRY8, so after the last table control moves on to the chained
            ' update steps.
            lReIniciando.Push(9)
            GoTo vExecuta
        End If
vTRY8:
        ' All nine checks are done at this point. fSvcPack809 runs only when fSvcPack790 returned
        ' "". The first non-empty message stops the chain, skips the last progress step and
        ' becomes this method's result.
        fSvcPack789 = fSvcPack790()

        If fSvcPack789 = "" Then fSvcPack789 = fSvcPack809()
        If fSvcPack789 <> "" Then GoTo Final

        ' Reached only on full success. The bar is set to 100 whatever vPasso reached.
        oProg.CR_SetProgresso("Setando Versão", 100)
        fSvcPack789 = ""
' Common exit: closes the progress window and leaves with whatever the function value holds at
' that moment.
Final:
        oProg.CR_Termina()
        Exit Function
vErro:
        ' The message reads "(number)-description", then "Processo: " with the current step, then
        ' the last SQL built. vSQL is never cleared, so if the error comes later, for example from
        ' fSvcPack790, it shows the last CREATE that was built.
        vErrMsg = "(" & Err.Number & ")-" & Err.Description & vbNewLine & "Processo: " & vProcesso & vbNewLine & vSQL
        ' Resume Next continues at the statement after the one that failed. If the CREATE itself
        ' failed, the Access check, progress and pop below still run, so the remaining tables
        ' are still attempted. The table that failed stays missing, and the existence check
        ' creates it on a later run.
        If MsgBox6(vErrMsg & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        ' Choosing No returns the message. Tables created before the error are not removed by this
        ' code.
        fSvcPack789 = vErrMsg
        Resume Final
vExecuta:
        ' The same statement text goes to AtualizaPostgres and then to the ADO connection. If
        ' AtualizaPostgres raises an error and the user continues, Resume Next still runs Execute.
        AtualizaPostgres(vSQL)
        mHdlADO.Execute(vSQL)
        ' This step only runs on Access. It uses the name of the table just created, which is
        ' taken from the statement itself.
        If mClasseBD = eTipoBanco.eAccess Then
            ' A result of 0 means the statement does not start with the expected prefix, and the
            ' permission step is skipped.
            vPosIni = InStr(vSQL, "CREATE " & mTableComplemento & " TABLE")
            If vPosIni > 0 Then
                ' This is the first "(" in the statement, which follows the table name as long as
                ' mTableComplemento contains none. For example, with a 13-character prefix at
                ' position 1 and "(" at 37, Mid takes 37 - 1 - 13 = 23 characters from position
                ' 14: a space plus a 22-character name, which Trim reduces to the name.
                vPosFim = InStr(vSQL, "(")
                ' The table name is cut out of the statement text from the end of the CREATE
                ' prefix up to the first "(".
                vTabAncora = Trim(Mid(vSQL, vPosIni + Len("CREATE " & mTableComplemento & " TABLE"), (vPosFim - vPosIni - Len("CREATE " & mTableComplemento & " TABLE"))))
                Call sSetPermiteStrNula(vTabAncora)
            End If
        End If
        ' Example: with three tables missing, the bar shows 11, then CShort(22.22) = 22, then
        ' CShort(33.33) = 33. With all nine missing, the last step gives CShort(100.0) = 100.
        vPasso = vPasso + 1
        ' Progress grows by vProgresso (100 / 9) for each table actually created, so it stays
        ' within 100. Tables that already exist add nothing, so the final figure depends on how
        ' many were missing.
        vPosIni = oProg.CR_SetProgresso(vProcesso, CShort(vPasso * vProgresso))
        DoEvents6()

        ' vExecuta expects exactly one pushed number. If it is reached with none, error 3 sends
        ' control to vErro instead of calling Pop on an empty stack.
        If lReIniciando.Count = 0 Then Err.Raise(3)

        ' Pop maps n to vTRY(n-1), the check after the block that pushed n. For example, 4 returns
        ' to vTRY3, which checks WEB_SOLICITACAO_DEPEND.
        Select Case lReIniciando.Pop()
            Case 1
                GoTo vTRY0
            Case 2
                GoTo vTRY1
            Case 3
                GoTo vTRY2
            Case 4
                GoTo vTRY3
            Case 5
                GoTo vTRY4
            Case 6
                GoTo vTRY5
            Case 7
                GoTo vTRY6
            Case 8
                GoTo vTRY7
            Case 9
                GoTo vTRY8
        End Select

    End Function

End Module
