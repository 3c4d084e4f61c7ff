' Brings the database schema up to date by creating each missing table and adding each missing
' column, one SQL statement at a time, while oProg shows progress. It returns an empty string on
' success, or a message when the run stops early. fSvcPack502 is a chain of guarded steps: each
' step asks fSeJaExisteTabela or fSeJaExisteColuna whether its object is already present. Only if
' it is not does the step build the statement in mExecuta, push its return number on hPILHA and
' jump to the shared Saida2 block. Saida2 executes the statement, advances the progress bar and
' pops the number to jump to the label after that step, so the steps always run in the order
' listed. Column types come from fTpDado, and the ALTER steps also depend on the strings
' InicializaVariaveis fills.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Module Pack1

    ' fTpDado type codes: 3 small integer, 4 long integer, 7 NUMERIC(18,6), 8 date, 10 VARCHAR(pTam).
    Private Enum TpDAD
        ''' <summary>
        ''' The member values must stay equal to the fTpDado type codes listed above, because the
        ''' enum value is what each call passes; renumbering a member would make every column of
        ''' that kind ask fTpDado for a different code.
        ''' </summary>
        tpSmallInt = 3
        tpInteger = 4
        tpNumeric = 7
        tpDate = 8
        tpChar = 10
    End Enum

    ''' <summary>
    ''' Takes no arguments and keeps its working state in locals, reading the shared names
    ''' mClasseBD, mTableComplemento, gsTSDADOS, gsTSINDEX, mHdlADO and oProg. A second run on a
    ''' database that already has every object skips all guarded steps, so only the CPA_BANCO_HORAS
    ''' drop and rebuild still execute, with a single progress share of about 2.22.
    ''' </summary>
    Public Function fSvcPack502() As String
        ' Return-point stack for the step chain. Each step pushes one number immediately before
        ' jumping to Saida2, and Saida2 pops it straight away, so between steps the stack is empty
        ' and it never holds more than one item. A step that pushes k comes back at label PosFor k
        ' for k from 1 to 44, and 45 comes back at SaidaBoa.
        Dim hPILHA As New Stack(Of Integer)
        ' Any runtime error from here on lands in MsgErro. That includes a failing mHdlADO.Execute
        ' and the deliberate Err.Raise in Saida2. MsgErro lets the user skip the failing statement
        ' and go on, or stop the whole run.
        On Error GoTo MsgErro
        ' Holds the SQL of the current step. Saida2 executes whatever it contains and MsgErro
        ' prints it, so a step must finish building it before the jump.
        Dim mExecuta As String = ""
        Dim I As Short, M As Short
        ' Caption of the current step, shown in the progress window and in the error text. Only
        ' steps that build a statement reassign it, so an error in the VisNoPortal update or the
        ' CPA_BANCO_HORAS drop reports whichever caption was set last.
        Dim mObjeto As String = ""
        ' Receives the name of a table just created, and only when mClasseBD is 0.
        Dim mTabela As String = ""
        Dim mERRO As String = ""
        ' Number of statements that have gone through Saida2 so far; it is multiplied by
        ' mProgresso to get the bar position.
        Dim J As Short
        Dim mProgresso As Double
        Dim mAlt As String = ""
        Dim mInc As String = ""
        Dim mAP As String = ""
        Dim mFP As String = ""

        ' Sets the window flags and titles before the first progress update. The tablespace exit,
        ' SaidaBoa and the stop path through MsgErro each end by calling oProg.CR_Termina.
        With oProg
            .CR_iAtivaGlobal = False
            .CR_iPermiteInterromper = False
            .CR_iTituloJanela = "Atualização 502"
            .CR_iTituloProcesso = "Atualizando tabelas..."
        End With

        ' 100 / 45 gives about 2.222, one share for each push number from 1 to 45. After 18
        ' executed statements, for example, the bar reads 18 × 2.222 = 40. Adding a step that goes
        ' through Saida2 means raising this 45 and adding a Case in Saida2.
        mProgresso = 100 / 45
        J = 0

        ' Shows one share (about 2.22) before anything runs. The first executed statement sets the
        ' same value again (J = 1), so the bar only moves visibly from the second statement on.
        oProg.CR_SetProgresso("Verificação", mProgresso * 1)
        ' Lets the progress window repaint before the first database call; Saida2 does the same
        ' after every statement.
        VB6Methods.DoEvents6()

        ' The tablespace names matter only when mClasseBD is 1, because only then do the CREATE
        ' statements add USING INDEX TABLESPACE and TABLESPACE clauses. If either name is blank,
        ' the user is asked for them here, before any statement is built.
        If (mClasseBD = 1) And ((gsTSDADOS = "") Or (gsTSINDEX = "")) Then
            mObjeto = "Solicitação Tablespaces"
            ' Only gfTSStatus is checked after the form closes. The CREATE statements later read
            ' gsTSDADOS and gsTSINDEX directly when they are built.
            SPTablespace.Show(1, Nothing)
            ' Leaves before any change reaches the database. It closes the progress window and
            ' returns a non-empty message, just as a stopped run does.
            If gfTSStatus = False Then oProg.CR_Termina() : Return "Tablespaces não informadas!"
        End If

        ' The ALTER steps below concatenate mInc, mAP and mFP as they
        ' stand after this call. Nothing else in this function assigns them, so this call must
        ' stay ahead of the first step.
        InicializaVariaveis(mAlt, mInc, mAP, mFP)

        ' Every step below has this shape: test, set mObjeto, build mExecuta, push its own number,
        ' jump to Saida2. A step whose object already exists falls through to the next PosFor
        ' label without touching hPILHA or J. CPA_CRACHA is keyed on Codigo alone, the only column
        ' passed True.
        If Not fSeJaExisteTabela("CPA_CRACHA") Then
            mObjeto = "Criando CPA_CRACHA"
            ' mTableComplemento sits between CREATE and TABLE in every CREATE. Saida2 searches for
            ' exactly this prefix to find the table name, so the two must be built the same way.
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_CRACHA ("
            ' The fTpDado result is appended straight after the column name, with nothing added
            ' before the next column or the Constraint clause. The text fTpDado returns must
            ' therefore carry the separator the SQL needs. The third argument is True for every
            ' primary-key column in this function, and for some non-key columns too.
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Digito " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Habilitado " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Via " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            ' Names the key constraint explicitly; every CREATE here uses a different name, and
            ' CPA_TEMP is the only one without a Constraint name.
            mExecuta = mExecuta & "Constraint PK_CRACHA "
            mExecuta = mExecuta & "Primary Key(Codigo)"
            ' With mClasseBD 1 the text ends as Primary Key(Codigo) USING INDEX TABLESPACE, then
            ' the index tablespace, then the closing parenthesis and TABLESPACE with the data
            ' tablespace. Any other value just closes the column list. Every CREATE below ends
            ' with the same branch.
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            ' Return number 1 brings Saida2 back to PosFor1. The push must come before the GoTo,
            ' because Saida2 raises error 3 when it finds the stack empty.
            hPILHA.Push(1)
            GoTo Saida2
        End If
PosFor1:
        ' CPA_DISPOSITIVO is created without CodFabricante and NroFabricacaoREP. Those two columns
        ' come from the ALTER step after CPA_PESSOA_LOCAL, so when this CREATE runs, that ALTER
        ' runs in the same pass.
        If Not fSeJaExisteTabela("CPA_DISPOSITIVO") Then
            mObjeto = "Criando CPA_DISPOSITIVO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_DISPOSITIVO ("
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Denominacao " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "TipoComunicacao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "ModoComunicacao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Catraca " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "COMNroDispositivo " & fTpDado(TpDAD.tpChar, 3, False, 0)
            mExecuta = mExecuta & "COMPorta " & fTpDado(TpDAD.tpChar, 10, False, 0)
            mExecuta = mExecuta & "COMVelocidade " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Situacao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CodLocal " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "EndIP " & fTpDado(TpDAD.tpChar, 25, False, 0)
            mExecuta = mExecuta & "PortaTCP " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_DISPOSITIVO "
            mExecuta = mExecuta & "Primary Key(Codigo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(2)
            GoTo Saida2
        End If
PosFor2:
        ' Three-column key of CodDispositivo, CodgrupoMensagem and TipoMensagem; all three pass
        ' True and every other column passes False.
        If Not fSeJaExisteTabela("CPA_DISPOSITIVO_MENSAGEM") Then
            mObjeto = "Criando CPA_DISPOSITIVO_MENSAGEM"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_DISPOSITIVO_MENSAGEM ("
            mExecuta = mExecuta & "CodDispositivo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "CodgrupoMensagem " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "TipoMensagem " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "MsgLinha1 " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "MsgLinha2 " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "NroCaracteresUsados " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Estilo " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "TempoExibicao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_DISP_MSG "
            mExecuta = mExecuta & "Primary Key(CodDispositivo,CodgrupoMensagem,TipoMensagem)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(3)
            GoTo Saida2
        End If
PosFor3:
        ' The doubled space after TABLE does no harm to Saida2: the Mid there starts right after
        ' TABLE, and Trim removes the extra space from the extracted name.
        If Not fSeJaExisteTabela("CPA_LAYOUT") Then
            mObjeto = "Criando CPA_LAYOUT"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_LAYOUT ("
            mExecuta = mExecuta & "CodLayout " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "NomeEquipamento " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "Constraint PK_LAYOUT "
            mExecuta = mExecuta & "Primary Key(CodLayout)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(4)
            GoTo Saida2
        End If
PosFor4:
        ' Keyed on CodLayout plus NroCampo. No statement here declares a foreign key to
        ' CPA_LAYOUT, so the order of these two steps does not depend on each other.
        If Not fSeJaExisteTabela("CPA_LAYOUT_DETALHE") Then
            mObjeto = "Criando CPA_LAYOUT_DETALHE"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_LAYOUT_DETALHE ("
            mExecuta = mExecuta & "CodLayout " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "NroCampo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Descricao " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "PosicaoInicial " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "NroPosicoes " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Significado " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_LAYOUT_DET "
            mExecuta = mExecuta & "Primary Key(CodLayout,NroCampo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(5)
            GoTo Saida2
        End If
PosFor5:
        ' Four-column key, two of its columns text (CodLotacao with 17 characters, CodHorario with
        ' 8). CPA_ESCALA_DETALHE repeats the same four columns with the same sizes and adds Cracha
        ' and DataEscalada to its key.
        If Not fSeJaExisteTabela("CPA_ESCALA") Then
            mObjeto = "Criando CPA_ESCALA"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA ("
            mExecuta = mExecuta & "CodEmpresa " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodLotacao " & fTpDado(TpDAD.tpChar, 17, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, True, 0)
            mExecuta = mExecuta & "Periodo " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "DataInicio " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "DataTermino " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "TipoEscala " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CodPessoaResponsavel " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_ESCALA "
            mExecuta = mExecuta & "Primary Key(CodEmpresa,Competencia,CodLotacao,CodHorario)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(6)
            GoTo Saida2
        End If
PosFor6:
        ' Six-column key; DataEscalada is a date and part of the key, so it passes True like the
        ' other five, while Cumprida is the only non-key column.
        If Not fSeJaExisteTabela("CPA_ESCALA_DETALHE") Then
            mObjeto = "Criando CPA_ESCALA_DETALHE"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA_DETALHE ("
            mExecuta = mExecuta & "CodEmpresa " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodLotacao " & fTpDado(TpDAD.tpChar, 17, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, True, 0)
            mExecuta = mExecuta & "Cracha " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "DataEscalada " & fTpDado(TpDAD.tpDate, 0, True, 0)
            mExecuta = mExecuta & "Cumprida " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_ESCALA_DET "
            mExecuta = mExecuta & "Primary Key(CodEmpresa,Competencia,CodLotacao,CodHorario,Cracha,DataEscalada)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(7)
            GoTo Saida2
        End If
PosFor7:
        ' Keyed on CodEmpHorario and CodHorario, sized 3 and 8. CPA_HORARIO_JORNADA and
        ' CPA_INICIO_CICLO below begin their keys with the same two columns and sizes.
        If Not fSeJaExisteTabela("CPA_HORARIO") Then
            mObjeto = "Criando CPA_HORARIO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_HORARIO ("
            mExecuta = mExecuta & "CodEmpHorario " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, True, 0)
            mExecuta = mExecuta & "TurnoUnico " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CHDiaria " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "RepousoSemanal " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "TipoCiclo " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "DiaSemanaInicioCiclo " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Compensatoria " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CodigoCJEF " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "IntervPreAssinalado " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Interjornada " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_HORARIO "
            mExecuta = mExecuta & "Primary Key(CodEmpHorario,CodHorario)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(8)
            GoTo Saida2
        End If
PosFor8:
        ' DispensaCalendario is already part of this CREATE. On a database where this step creates
        ' the table, the later ALTER for that column finds it and is skipped; that ALTER runs only
        ' where the table exists without it.
        If Not fSeJaExisteTabela("CPA_HORARIO_JORNADA") Then
            mObjeto = "Criando CPA_HORARIO_JORNADA"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_HORARIO_JORNADA ("
            mExecuta = mExecuta & "CodEmpHorario " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, True, 0)
            mExecuta = mExecuta & "Ciclo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "DiaSemana " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "RepousoSemanal " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Turno1Inicio " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Turno1Fim " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Turno2Inicio " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Turno2Fim " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Folga " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "DispensaCalendario " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_HORAR_JORNADA "
            mExecuta = mExecuta & "Primary Key(CodEmpHorario,CodHorario,Ciclo,DiaSemana)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(9)
            GoTo Saida2
        End If
PosFor9:
        ' Denominacao passes True although the key is only CodEmpresa and Codigo, so the third
        ' fTpDado argument is not tied to key membership alone.
        If Not fSeJaExisteTabela("CPA_LOCAL") Then
            mObjeto = "Criando CPA_LOCAL"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_LOCAL ("
            mExecuta = mExecuta & "CodEmpresa " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Denominacao " & fTpDado(TpDAD.tpChar, 70, True, 0)
            mExecuta = mExecuta & "TipoUso " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Turno1Fim " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "TipoAcesso " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_LOCALACC "
            mExecuta = mExecuta & "Primary Key(CodEmpresa,Codigo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(10)
            GoTo Saida2
        End If
PosFor10:
        ' All four columns pass True and all four form the key, so the table holds nothing besides
        ' its key.
        If Not fSeJaExisteTabela("CPA_LOCAL_LOTACAO") Then
            mObjeto = "Criando CPA_LOCAL_LOTACAO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_LOCAL_LOTACAO ("
            mExecuta = mExecuta & "CodEmpresa " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "CodLocal " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "CodEmpLotac " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "CodLotacao " & fTpDado(TpDAD.tpChar, 17, True, 0)
            mExecuta = mExecuta & "Constraint PK_LOCAL_LOT "
            mExecuta = mExecuta & "Primary Key(CodEmpresa,CodLocal,CodEmpLotac,CodLotacao)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(11)
            GoTo Saida2
        End If
PosFor11:
        ' Referencia and Valor use the NUMERIC code with size 0. Going by the type list above,
        ' their precision comes from the type code and not from the size argument.
        If Not fSeJaExisteTabela("CPA_MOVIMENTO_APURADO") Then
            mObjeto = "Criando CPA_MOVIMENTO_APURADO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_MOVIMENTO_APURADO ("
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodRubrica " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Referencia " & fTpDado(TpDAD.tpNumeric, 0, False, 0)
            mExecuta = mExecuta & "Valor " & fTpDado(TpDAD.tpNumeric, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_PTO_MOVIMENTO "
            mExecuta = mExecuta & "Primary Key(CodPessoa,Competencia,CodRubrica)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(12)
            GoTo Saida2
        End If
PosFor12:
        ' Valor is stored as 50-character text, not as a number, beside a 70-character Descricao.
        If Not fSeJaExisteTabela("CPA_PARAMETRO") Then
            mObjeto = "Criando CPA_PARAMETRO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_PARAMETRO ("
            mExecuta = mExecuta & "CodEmpresa " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Descricao " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "Valor " & fTpDado(TpDAD.tpChar, 50, False, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_PARAMETRO "
            mExecuta = mExecuta & "Primary Key(CodEmpresa, Codigo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(13)
            GoTo Saida2
        End If
PosFor13:
        ' CarregadoREP is part of this CREATE and is also the target of a later ALTER, which runs
        ' only where CPA_PESSOA exists without that column.
        If Not fSeJaExisteTabela("CPA_PESSOA") Then
            mObjeto = "Criando CPA_PESSOA"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_PESSOA ("
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "VIP " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "TipoMarcacao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "MarcaIntervalo " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "TipoHorario " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Cracha " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "CarregadoREP " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_PESSOA "
            mExecuta = mExecuta & "Primary Key(CodPessoa)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(14)
            GoTo Saida2
        End If
PosFor14:
        ' Two-column key of CodPessoa and CodLocal, and no other columns.
        If Not fSeJaExisteTabela("CPA_PESSOA_LOCAL") Then
            mObjeto = "Criando CPA_PESSOA_LOCAL"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_PESSOA_LOCAL ("
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodLocal " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_PESLOC "
            mExecuta = mExecuta & "Primary Key(CodPessoa,CodLocal)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(15)
            GoTo Saida2
        End If
PosFor15:
        ' Placed after the CPA_DISPOSITIVO step, whose CREATE it extends. It is guarded on
        ' CodFabricante only, although it also adds NroFabricacaoREP in the same statement.
        If Not fSeJaExisteColuna("CPA_DISPOSITIVO", "CodFabricante") Then
            mObjeto = "Alterando CPA_DISPOSITIVO"
            ' Each ALTER is framed by mInc and mAP before the new columns and
            ' mFP after them. The fourth fTpDado argument is nonzero only in these
            ' ALTER steps; every CREATE passes 0.
            mExecuta = "ALTER TABLE CPA_DISPOSITIVO" & mInc & mAP
            mExecuta = mExecuta & "CodFabricante " & fTpDado(TpDAD.tpSmallInt, 0, False, 3)
            mExecuta = mExecuta & "NroFabricacaoREP " & fTpDado(TpDAD.tpChar, 17, False, 4)
            ' The ALTER steps have no mClasseBD branch, so the tablespace names play no part in
            ' them.
            mExecuta = mExecuta & mFP
            ' Saida2 skips the table-name extraction for this statement, because an ALTER never
            ' contains the CREATE prefix it searches for.
            hPILHA.Push(16)
            GoTo Saida2
        End If
PosFor16:
        ' CNPJ and CodigoMTE pass True even though the key is Codigo alone.
        If Not fSeJaExisteTabela("CPA_FABRICANTE") Then
            mObjeto = "Criando CPA_FABRICANTE"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_FABRICANTE ("
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "RazaoSocial " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "CNPJ " & fTpDado(TpDAD.tpChar, 17, True, 0)
            mExecuta = mExecuta & "CodigoMTE " & fTpDado(TpDAD.tpChar, 30, True, 0)
            mExecuta = mExecuta & "Constraint PK_PTO_FABRICAN "
            mExecuta = mExecuta & "Primary Key(Codigo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(17)
            GoTo Saida2
        End If
PosFor17:
        ' CodHorario here is a small integer, unlike the 8-character CodHorario of CPA_HORARIO and
        ' CPA_ESCALA. The four columns after the key are all 4-character text.
        If Not fSeJaExisteTabela("CPA_ACJEF_TR2") Then
            mObjeto = "Criando CPA_ACJEF_TR2"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_ACJEF_TR2 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Entrada " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "IntervaloInicio " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "IntervaloFim " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "Saida " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "Constraint PK_ACJEFTR2 "
            mExecuta = mExecuta & "Primary Key(Competencia, CodHorario)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(18)
            GoTo Saida2
        End If
PosFor18:
        If Not fSeJaExisteTabela("CPA_ACJEF_TR3") Then
            mObjeto = "Criando CPA_ACJEF_TR3"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_ACJEF_TR3 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "NroPIS " & fTpDado(TpDAD.tpChar, 12, True, 0)
            mExecuta = mExecuta & "DataInicioJornada " & fTpDado(TpDAD.tpDate, 0, True, 0)
            mExecuta = mExecuta & "HoraEntrada " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "HorasDiurnas " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasNoturnas " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasFaltaAtrazos " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasI " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIPerc " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIModo " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "HorasExtrasII " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIIPerc " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIIModo " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "HorasExtrasIII " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIIIPerc " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIIIModo " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "HorasExtrasIV " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIVPerc " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "HorasExtrasIVModo " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "SaldoHorasCompensar " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "SinalCompensacao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_ACJEFTR3 "
            mExecuta = mExecuta & "Primary Key(Competencia,NroPIS,DataInicioJornada)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(19)
            GoTo Saida2
        End If
PosFor19:
        ' Keyed on Competencia alone, so it holds at most one row per Competencia value. The other
        ' AFD tables below add Sequencia, or marking fields, to that key.
        If Not fSeJaExisteTabela("CPA_AFD_TR1") Then
            mObjeto = "Criando CPA_AFD_TR1"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_AFD_TR1 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "TipoEmpregador " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "NroCadRF " & fTpDado(TpDAD.tpChar, 14, False, 0)
            mExecuta = mExecuta & "NroCEI " & fTpDado(TpDAD.tpChar, 12, False, 0)
            mExecuta = mExecuta & "RazaoSocial " & fTpDado(TpDAD.tpChar, 150, False, 0)
            mExecuta = mExecuta & "NroFabricaREP " & fTpDado(TpDAD.tpChar, 17, False, 0)
            mExecuta = mExecuta & "DataInicial " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "DataFinal " & fTpDado(TpDAD.tpDate, 0, False, 0)
            ' The extra space after the column name only widens the SQL text and does not change
            ' the column.
            mExecuta = mExecuta & "DataGeracao  " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "HoraGeracao " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "Sequencia " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFD_TR1 "
            mExecuta = mExecuta & "Primary Key(Competencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(20)
            GoTo Saida2
        End If
PosFor20:
        ' Shares TipoEmpregador, NroCadRF, NroCEI and RazaoSocial with CPA_AFD_TR1, with the same
        ' types and sizes, and adds Sequencia to the key.
        If Not fSeJaExisteTabela("CPA_AFD_TR2") Then
            mObjeto = "Criando CPA_AFD_TR2"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_AFD_TR2 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Sequencia " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "DataGravacao " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "HoraGravacao " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "TipoEmpregador " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "NroCadRF " & fTpDado(TpDAD.tpChar, 14, False, 0)
            mExecuta = mExecuta & "NroCEI " & fTpDado(TpDAD.tpChar, 12, False, 0)
            mExecuta = mExecuta & "RazaoSocial " & fTpDado(TpDAD.tpChar, 150, False, 0)
            mExecuta = mExecuta & "LocalPrestacao " & fTpDado(TpDAD.tpChar, 100, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFD_TR2 "
            mExecuta = mExecuta & "Primary Key(Competencia,Sequencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(21)
            GoTo Saida2
        End If
PosFor21:
        ' HoraMarcacao is 4-character text inside the key. Desconsidera is created here and also
        ' added by a later ALTER, which runs only where this table exists without it.
        If Not fSeJaExisteTabela("CPA_AFD_TR3") Then
            mObjeto = "Criando CPA_AFD_TR3"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_AFD_TR3 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "NroPIS " & fTpDado(TpDAD.tpChar, 12, True, 0)
            mExecuta = mExecuta & "DataMarcacao " & fTpDado(TpDAD.tpDate, 0, True, 0)
            mExecuta = mExecuta & "HoraMarcacao " & fTpDado(TpDAD.tpChar, 4, True, 0)
            mExecuta = mExecuta & "Desconsidera " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFD_TR3 "
            mExecuta = mExecuta & "Primary Key(Competencia,NroPIS,DataMarcacao,HoraMarcacao)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(22)
            GoTo Saida2
        End If
PosFor22:
        ' Keyed on Competencia and Sequencia, like CPA_AFD_TR2, CPA_AFD_TR5 and CPA_AFD_TR9.
        If Not fSeJaExisteTabela("CPA_AFD_TR4") Then
            mObjeto = "Criando CPA_AFD_TR4"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_AFD_TR4 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Sequencia " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "DataAntesAjuste " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "HoraAntesAjuste " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "DataAjustada " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "HoraAjustada " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFD_TR4 "
            mExecuta = mExecuta & "Primary Key(Competencia,Sequencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(23)
            GoTo Saida2
        End If
PosFor23:
        ' TipoOperacao is a single character and NomeEmpregado holds 52 characters; NroPIS has the
        ' same 12-character size as in the other tables.
        If Not fSeJaExisteTabela("CPA_AFD_TR5") Then
            mObjeto = "Criando CPA_AFD_TR5"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_AFD_TR5 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Sequencia " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "DataGravacaoMT " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "HoraGravacaoMT " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "TipoOperacao " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "NroPIS " & fTpDado(TpDAD.tpChar, 12, False, 0)
            mExecuta = mExecuta & "NomeEmpregado " & fTpDado(TpDAD.tpChar, 52, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFD_TR5 "
            mExecuta = mExecuta & "Primary Key(Competencia,Sequencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(24)
            GoTo Saida2
        End If
PosFor24:
        ' The four QuantRegTipo counters are long integers, while the key again is Competencia and
        ' Sequencia.
        If Not fSeJaExisteTabela("CPA_AFD_TR9") Then
            mObjeto = "Criando CPA_AFD_TR9"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_AFD_TR9 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Sequencia " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "QuantRegTipo2 " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "QuantRegTipo3 " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "QuantRegTipo4 " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "QuantRegTipo5 " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFD_TR9 "
            mExecuta = mExecuta & "Primary Key(Competencia,Sequencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(25)
            GoTo Saida2
        End If
PosFor25:
        ' The key order differs from CPA_AFD_TR3: DataMarcacao and HoraMarcacao come before
        ' NroPIS. CodHorCJEF is in this CREATE and in a later ALTER that runs only where the
        ' column is missing.
        If Not fSeJaExisteTabela("CPA_AFDT_TR2") Then
            mObjeto = "Criando CPA_AFDT_TR2"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_AFDT_TR2 ("
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "DataMarcacao " & fTpDado(TpDAD.tpDate, 0, True, 0)
            mExecuta = mExecuta & "HoraMarcacao " & fTpDado(TpDAD.tpChar, 4, True, 0)
            mExecuta = mExecuta & "NroPIS " & fTpDado(TpDAD.tpChar, 12, True, 0)
            mExecuta = mExecuta & "NroFabREP " & fTpDado(TpDAD.tpChar, 17, False, 0)
            mExecuta = mExecuta & "TipoMarcacao " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "NroSeqEmpregado " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "TipoOperacao " & fTpDado(TpDAD.tpChar, 1, False, 0)
            mExecuta = mExecuta & "Motivo " & fTpDado(TpDAD.tpChar, 100, False, 0)
            mExecuta = mExecuta & "CodHorCJEF " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFDT_TR2 "
            mExecuta = mExecuta & "Primary Key(Competencia,DataMarcacao,HoraMarcacao,NroPIS)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(26)
            GoTo Saida2
        End If
PosFor26:
        ' Plain code table of a small-integer Codigo and a 100-character Descricao.
        If Not fSeJaExisteTabela("CPA_AFDT_MOTIVO") Then
            mObjeto = "Criando CPA_AFDT_MOTIVO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_AFDT_MOTIVO ("
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Descricao " & fTpDado(TpDAD.tpChar, 100, False, 0)
            mExecuta = mExecuta & "Constraint PK_AFDT_MOTIVO "
            mExecuta = mExecuta & "Primary Key(Codigo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(27)
            GoTo Saida2
        End If
PosFor27:
        ' Ciclo is in this CREATE and also added later by an ALTER for tables that lack it.
        ' CPA_OCORRENCIA_PONTO reuses this key (CodPessoa, Competencia, Indice) and adds
        ' CodOcorrencia to it.
        If Not fSeJaExisteTabela("CPA_IMAGEM_PONTO") Then
            mObjeto = "Criando CPA_IMAGEM_PONTO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_IMAGEM_PONTO ("
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Indice " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Processado " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "DataMarcada " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, False, 0)
            mExecuta = mExecuta & "T1Entrada " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "T1Saida " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "T2Entrada " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "T2Saida " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "TEEntrada " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "TESaida " & fTpDado(TpDAD.tpChar, 4, False, 0)
            mExecuta = mExecuta & "Controle " & fTpDado(TpDAD.tpChar, 6, False, 0)
            mExecuta = mExecuta & "Ciclo " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_IMG_PONTO "
            mExecuta = mExecuta & "Primary Key(CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(28)
            GoTo Saida2
        End If
PosFor28:
        ' The only table here without the CPA_ prefix; Observacao, at 250 characters, is the
        ' longest text column in the function.
        If Not fSeJaExisteTabela("RGL_HISTORICO_HORARIO") Then
            mObjeto = "Criando RGL_HISTORICO_HORARIO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE RGL_HISTORICO_HORARIO ("
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "DataAlteracao " & fTpDado(TpDAD.tpDate, 0, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, True, 0)
            mExecuta = mExecuta & "Observacao " & fTpDado(TpDAD.tpChar, 250, False, 0)
            mExecuta = mExecuta & "Constraint PK_HIST_HORARIO "
            mExecuta = mExecuta & "Primary Key(CodPessoa,DataAlteracao,CodHorario)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(29)
            GoTo Saida2
        End If
PosFor29:
        If Not fSeJaExisteTabela("CPA_OCORRENCIA_PONTO") Then
            mObjeto = "Criando CPA_OCORRENCIA_PONTO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA_PONTO ("
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Indice " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "CodOcorrencia " & fTpDado(TpDAD.tpSmallInt, 20, True, 0)
            mExecuta = mExecuta & "ValorOcorrencia " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "ValorAbonado " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Justificativa " & fTpDado(TpDAD.tpChar, 70, False, 0)
            mExecuta = mExecuta & "Constraint PK_OCORR_CARTAO "
            mExecuta = mExecuta & "Primary Key(CodPessoa,Competencia,Indice,CodOcorrencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(30)
            GoTo Saida2
        End If
PosFor30:
        ' CausaExcecao is already in this CREATE, so its ALTER right after is skipped whenever
        ' this step creates the table. VisNoPortal is not, so its ALTER and the update that
        ' follows run in the same pass.
        If Not fSeJaExisteTabela("CPA_OCORRENCIA") Then
            mObjeto = "Criando CPA_OCORRENCIA"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_OCORRENCIA ("
            mExecuta = mExecuta & "Codigo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Descricao " & fTpDado(TpDAD.tpChar, 40, False, 0)
            mExecuta = mExecuta & "Duracao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Opcional " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CodRubrica " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CausaExcecao " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_OCORRENCIA "
            mExecuta = mExecuta & "Primary Key(Codigo)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(31)
            GoTo Saida2
        End If
PosFor31:
        ' Runs only where CPA_OCORRENCIA exists but lacks CausaExcecao, that is, where the CREATE
        ' above was skipped.
        If Not fSeJaExisteColuna("CPA_OCORRENCIA", "CausaExcecao") Then
            mObjeto = "Alterando CPA_OCORRENCIA"
            mExecuta = "ALTER TABLE CPA_OCORRENCIA" & mInc & mAP
            mExecuta = mExecuta & "CausaExcecao " & fTpDado(TpDAD.tpSmallInt, 0, False, 4)
            mExecuta = mExecuta & mFP
            mExecuta = mExecuta
            hPILHA.Push(32)
            GoTo Saida2
        End If
PosFor32:
        ' Adds DispensaCalendario only to a CPA_HORARIO_JORNADA that already existed without it;
        ' the CREATE step includes the column.
        If Not fSeJaExisteColuna("CPA_HORARIO_JORNADA", "DispensaCalendario") Then
            mObjeto = "Alterando CPA_HORARIO_JORNADA"
            mExecuta = "ALTER TABLE CPA_HORARIO_JORNADA" & mInc & mAP
            mExecuta = mExecuta & "DispensaCalendario " & fTpDado(TpDAD.tpSmallInt, 0, False, 4)
            mExecuta = mExecuta & mFP
            mExecuta = mExecuta
            hPILHA.Push(33)
            GoTo Saida2
        End If
PosFor33:
        ' Same pattern for CodHorCJEF in CPA_AFDT_TR2, with the same fourth fTpDado argument as
        ' the two ALTER steps before it.
        If Not fSeJaExisteColuna("CPA_AFDT_TR2", "CodHorCJEF") Then
            mObjeto = "Alterando CPA_AFDT_TR2"
            mExecuta = "ALTER TABLE CPA_AFDT_TR2" & mInc & mAP
            mExecuta = mExecuta & "CodHorCJEF " & fTpDado(TpDAD.tpSmallInt, 0, False, 4)
            mExecuta = mExecuta & mFP
            mExecuta = mExecuta
            hPILHA.Push(34)
            GoTo Saida2
        End If
PosFor34:
        ' Every column is in the key, and CodTurma is 2-character text.
        If Not fSeJaExisteTabela("CPA_ESCALA_TURMA") Then
            mObjeto = "Criando CPA_ESCALA_TURMA"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_ESCALA_TURMA ("
            mExecuta = mExecuta & "CodEmpLotacao " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "CodLotacao " & fTpDado(TpDAD.tpChar, 17, True, 0)
            mExecuta = mExecuta & "CodTurma " & fTpDado(TpDAD.tpChar, 2, True, 0)
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Constraint PK_ESCTURMA "
            mExecuta = mExecuta & "Primary Key(CodEmpLotacao,CodLotacao,CodTurma,CodPessoa)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(35)
            GoTo Saida2
        End If
PosFor35:
        ' Ciclo passes True although the key stops at CompetAnt.
        If Not fSeJaExisteTabela("CPA_INICIO_CICLO") Then
            mObjeto = "Criando CPA_INICIO_CICLO"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_INICIO_CICLO ("
            mExecuta = mExecuta & "CodEmpHorario " & fTpDado(TpDAD.tpChar, 3, True, 0)
            mExecuta = mExecuta & "CodHorario " & fTpDado(TpDAD.tpChar, 8, True, 0)
            mExecuta = mExecuta & "CompetAnt " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Ciclo " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Constraint PK_INICICLO "
            mExecuta = mExecuta & "Primary Key(CodEmpHorario,CodHorario,CompetAnt)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(36)
            GoTo Saida2
        End If
PosFor36:
        ' InicJor passes True, but the key is only NroEstacao and CodPessoa. NroEstacao leads the
        ' key here, in the other CPA_REL_ tables, in CPA_TEMP and in CPA_BANCO_HORAS.
        If Not fSeJaExisteTabela("CPA_REL_AUS") Then
            mObjeto = "Criando CPA_REL_AUS"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_REL_AUS ("
            mExecuta = mExecuta & "NroEstacao " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "InicJor " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Constraint PK_RELAUS "
            mExecuta = mExecuta & "Primary Key(NroEstacao,CodPessoa)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(37)
            GoTo Saida2
        End If
PosFor37:
        ' The three ALTER steps from here on pass 2 as the fourth fTpDado argument, where the
        ' earlier ALTER steps pass 3 or 4.
        If Not fSeJaExisteColuna("CPA_AFD_TR3", "Desconsidera") Then
            mObjeto = "Alterando CPA_AFD_TR3"
            mExecuta = "ALTER TABLE CPA_AFD_TR3" & mInc & mAP
            mExecuta = mExecuta & "Desconsidera " & fTpDado(TpDAD.tpSmallInt, 0, False, 2)
            mExecuta = mExecuta & mFP
            hPILHA.Push(38)
            GoTo Saida2
        End If
PosFor38:
        If Not fSeJaExisteColuna("CPA_IMAGEM_PONTO", "Ciclo") Then
            mObjeto = "Alterando CPA_IMAGEM_PONTO"
            mExecuta = "ALTER TABLE CPA_IMAGEM_PONTO" & mInc & mAP
            mExecuta = mExecuta & "Ciclo " & fTpDado(TpDAD.tpSmallInt, 0, False, 2)
            mExecuta = mExecuta & mFP
            hPILHA.Push(39)
            GoTo Saida2
        End If
PosFor39:
        If Not fSeJaExisteColuna("CPA_PESSOA", "CarregadoREP") Then
            mObjeto = "Alterando CPA_PESSOA"
            mExecuta = "ALTER TABLE CPA_PESSOA" & mInc & mAP
            mExecuta = mExecuta & "CarregadoREP " & fTpDado(TpDAD.tpSmallInt, 0, False, 2)
            mExecuta = mExecuta & mFP
            hPILHA.Push(40)
            GoTo Saida2
        End If
PosFor40:
        ' CodOcorrencia passes True but lies outside the key, which ends at Indice; CorR, CorG and
        ' CorB are small integers.
        If Not fSeJaExisteTabela("CPA_REL_FICHAFREQ") Then
            mObjeto = "Criando CPA_REL_FICHAFREQ"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_REL_FICHAFREQ ("
            mExecuta = mExecuta & "NroEstacao " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Indice " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Data " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "CodOcorrencia " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "CorR " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CorG " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "CorB " & fTpDado(TpDAD.tpSmallInt, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_REL_FICHAFREQ "
            mExecuta = mExecuta & "Primary Key(NroEstacao,CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(41)
            GoTo Saida2
        End If
PosFor41:
        ' Entrada, Saida, Excesso and Interjornada are 5-character text and pass True, though the
        ' key ends at Indice.
        If Not fSeJaExisteTabela("CPA_REL_JORNADA") Then
            mObjeto = "Criando CPA_REL_JORNADA"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_REL_JORNADA ("
            mExecuta = mExecuta & "NroEstacao " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Indice " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Data " & fTpDado(TpDAD.tpDate, 0, False, 0)
            mExecuta = mExecuta & "Entrada " & fTpDado(TpDAD.tpChar, 5, True, 0)
            mExecuta = mExecuta & "Saida " & fTpDado(TpDAD.tpChar, 5, True, 0)
            mExecuta = mExecuta & "Excesso " & fTpDado(TpDAD.tpChar, 5, True, 0)
            mExecuta = mExecuta & "Interjornada " & fTpDado(TpDAD.tpChar, 5, True, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_REL_JORNADA "
            mExecuta = mExecuta & "Primary Key(NroEstacao,CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(42)
            GoTo Saida2
        End If
PosFor42:
        ' No Constraint clause precedes Primary Key, so this key has no name of its own. It uses
        ' the same four-column key as the two report tables above and has no other columns.
        If Not fSeJaExisteTabela("CPA_TEMP") Then
            mObjeto = "Criando CPA_TEMP"
            mExecuta = "CREATE " & mTableComplemento & " TABLE CPA_TEMP ("
            mExecuta = mExecuta & "NroEstacao " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Indice " & fTpDado(TpDAD.tpSmallInt, 0, True, 0)
            mExecuta = mExecuta & "Primary Key(NroEstacao,CodPessoa,Competencia,Indice)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            hPILHA.Push(43)
            GoTo Saida2
        End If
PosFor43:
        ' Unlike every other step, this one has an Else. When VisNoPortal already exists, control
        ' jumps past the update at PosFor44 straight to the CPA_BANCO_HORAS work, so the update
        ' runs only in the pass that adds the column.
        If Not fSeJaExisteColuna("CPA_OCORRENCIA", "VisNoPortal") Then
            mObjeto = "Alterando CPA_OCORRENCIA"
            mExecuta = "ALTER TABLE CPA_OCORRENCIA" & mInc & mAP
            mExecuta = mExecuta & "VisNoPortal " & fTpDado(TpDAD.tpSmallInt, 0, False, 2)
            mExecuta = mExecuta & mFP
            hPILHA.Push(44)
            GoTo Saida2
        Else
            GoTo Pos_CadCodigoEspecial
        End If
PosFor44:
        ' Sets VisNoPortal to 1 where Codigo is 50 or more. It is executed directly, without
        ' AtualizaPostgres, a push or a progress share, and control then falls through to the
        ' CPA_BANCO_HORAS work.
        mExecuta = "Update CPA_OCORRENCIA set VisNoPortal = 1 where Codigo >=50"
        mHdlADO.Execute(mExecuta)

Pos_CadCodigoEspecial:
        ' This drop runs on every execution when the table exists, so any rows in
        ' CPA_BANCO_HORAS are lost each time and the table is rebuilt below. It goes straight to
        ' mHdlADO.Execute rather than through Saida2, so it adds no progress. A missing table is
        ' not dropped.
        mExecuta = "DROP TABLE CPA_BANCO_HORAS"
        If fSeJaExisteTabela("CPA_BANCO_HORAS") Then mHdlADO.Execute(mExecuta)

        ' After the drop this is normally true. The Else branch is taken only if the table still
        ' exists, which happens when the drop failed and the user chose to continue; the function
        ' then ends with success and the table is not rebuilt.
        If Not fSeJaExisteTabela("CPA_BANCO_HORAS") Then
            mObjeto = "Criando CPA_BANCO_HORAS"
            mExecuta = "CREATE " & mTableComplemento & " TABLE  CPA_BANCO_HORAS ("
            mExecuta = mExecuta & "NroEstacao " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "CodPessoa " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "Competencia " & fTpDado(TpDAD.tpInteger, 0, True, 0)
            mExecuta = mExecuta & "SaldoNeg " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "SaldoPos " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "AtualNeg " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "AtualPos " & fTpDado(TpDAD.tpInteger, 0, False, 0)
            mExecuta = mExecuta & "Constraint PK_CPA_BANCO_HORAS "
            mExecuta = mExecuta & "Primary Key(NroEstacao,CodPessoa,Competencia)"
            If mClasseBD = 1 Then
                mExecuta = mExecuta & " USING INDEX TABLESPACE " & gsTSINDEX
                mExecuta = mExecuta & ") TABLESPACE " & gsTSDADOS
            Else
                mExecuta = mExecuta & ")"
            End If
            ' 45 is the last return number; Saida2 maps it to SaidaBoa, so this statement's share
            ' brings the bar to its final position just before the function ends.
            hPILHA.Push(45)
        Else
            GoTo SaidaBoa
        End If

        ' Reached only from the branch that built the CREATE above, because the Else jumps to
        ' SaidaBoa.
        GoTo Saida2

SaidaBoa:
        ' An empty result also comes back when the user answered Yes to every error, since MsgErro
        ' sets the result only when the answer is No.
        fSvcPack502 = ""
Saida:
        ' Shared exit for success and for a stopped run, so the progress window is closed on both
        ' paths.
        oProg.CR_Termina()
        Exit Function
MsgErro:
        ' The number and description are those of the error that led here, including error 3 from
        ' the stack check in Saida2. mObjeto and mExecuta still hold the caption and statement of
        ' the last step that set them.
        mERRO = "(" & Err.Number & ")-" & Err.Description & vbCrLf & "Processo: " & mObjeto & vbCrLf & mExecuta
        ' Yes resumes at the statement after the failing one. For a failed Execute in Saida2, the
        ' step is skipped but still counted for progress, and the chain goes on to the next step.
        ' No falls through to keep the message as the result.
        If VB6Methods.MsgBox6(mERRO & "!Continua atualização?", MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
            Resume Next
        End If
        fSvcPack502 = mERRO
        ' Resume Saida clears the error state and leaves through CR_Termina, so the window is
        ' closed on this path too.
        Resume Saida

Saida2:
        ' Receives each statement just before it is executed. The VisNoPortal update and the
        ' CPA_BANCO_HORAS drop bypass this block and never pass through it.
        AtualizaPostgres(mExecuta)
        mHdlADO.Execute(mExecuta)
        ' Only with mClasseBD 0 is a newly created table handed to sSetPermiteStrNula. ALTER
        ' statements do not contain the CREATE prefix, so InStr returns 0 for them and the block
        ' is skipped.
        If mClasseBD = 0 Then
            I = InStr(mExecuta, "CREATE " & mTableComplemento & " TABLE")
            If I Then
                M = InStr(mExecuta, "(")
                ' Takes the text between the end of the prefix and the first parenthesis. For
                ' instance, with a 14-character prefix starting at I = 1 and "(" at M = 26 in "...
                ' TABLE CPA_LOCAL (", Mid starts at 15 and takes 26 - 1 - 14 = 11 characters, "
                ' CPA_LOCAL ", which Trim reduces to CPA_LOCAL.
                mTabela = Trim(Mid(mExecuta, I + Len("CREATE " & mTableComplemento & " TABLE"), M - I - Len("CREATE " & mTableComplemento & " TABLE")))
                sSetPermiteStrNula(mTabela)
            End If
        End If

        ' J counts only statements that reached Saida2, so skipped steps do not move the progress
        ' value. mProgresso is one share for each of the 45 possible statements, so it stays within 100.
        J = J + 1
        I = oProg.CR_SetProgresso(mObjeto, (J * mProgresso))
        VB6Methods.DoEvents6()

        ' Every step pushes before jumping here, so an empty stack means a jump without a push.
        ' Err.Raise(3) sends that case to MsgErro instead of letting Stack.Pop throw inside the
        ' Select.
        If hPILHA.Count = 0 Then Err.Raise(3)
        ' Dispatches on the popped number: k from 1 to 44 goes to PosFor k, the label right after
        ' the step that pushed k, and 45 goes to SaidaBoa. A new step needs an unused number, its
        ' own label after it and a matching Case here.
        Select Case hPILHA.Pop
            Case 1
                GoTo PosFor1
            Case 2
                GoTo PosFor2
            Case 3
                GoTo PosFor3
            Case 4
                GoTo PosFor4
            Case 5
                GoTo PosFor5
            Case 6
                GoTo PosFor6
            Case 7
                GoTo PosFor7
            Case 8
                GoTo PosFor8
            Case 9
                GoTo PosFor9
            Case 10
                GoTo PosFor10
            Case 11
                GoTo PosFor11
            Case 12
                GoTo PosFor12
            Case 13
                GoTo PosFor13
            Case 14
                GoTo PosFor14
            Case 15
                GoTo PosFor15
            Case 16
                GoTo PosFor16
            Case 17
                GoTo PosFor17
            Case 18
                GoTo PosFor18
            Case 19
                GoTo PosFor19
            Case 20
                GoTo PosFor20
            Case 21
                GoTo PosFor21
            Case 22
                GoTo PosFor22
            Case 23
                GoTo PosFor23
            Case 24
                GoTo PosFor24
            Case 25
                GoTo PosFor25
            Case 26
                GoTo PosFor26
            Case 27
                GoTo PosFor27
            Case 28
                GoTo PosFor28
            Case 29
                GoTo PosFor29
            Case 30
                GoTo PosFor30
            Case 31
                GoTo PosFor31
            Case 32
                GoTo PosFor32
            Case 33
                GoTo PosFor33
            Case 34
                GoTo PosFor34
            Case 35
                GoTo PosFor35
            Case 36
                GoTo PosFor36
            Case 37
                GoTo PosFor37
            Case 38
                GoTo PosFor38
            Case 39
                GoTo PosFor39
            Case 40
                GoTo PosFor40
            Case 41
                GoTo PosFor41
            Case 42
                GoTo PosFor42
            Case 43
                GoTo PosFor43
            Case 44
                GoTo PosFor44
            Case 45
                GoTo SaidaBoa
        End Select

        Exit Function

    End Function

End Module
