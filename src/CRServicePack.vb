Imports CRRotinas
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Math
Imports VBLibrary

''' <summary>
''' COM-visible update component. Set CR_Versao, CR_ClasseBD and CR_Conexao, call CR_Inicializa,
''' then call CR_ExecSrvPack once per step number. After any False result, CR_MsgErro holds the
''' reason.
''' </summary>
<ProgId("ValnoVia.CRServicePack"),
VB6Object("ValnoVia.CRServicePack")>
Public Class CRServicePack


#Region "Variáveis Privadas"
    ''' <summary>
    ''' Holds the trimmed product version. CR_Inicializa stops with "Falta versão do produto!" while
    ''' this is still empty, so CR_Versao must be set before initializing.
    ''' </summary>
    Private mVersao As String = ""
    ''' <summary>
    ''' After a successful CR_Inicializa this is 763 or 770. Otherwise it stays 0, or is 7 when the
    ''' recorded version is refused.
    ''' </summary>
    Private mBDVersao As Int16
    ''' <summary>
    ''' Stays 0 when the latest version text has no "SP" marker, so no step number is treated as
    ''' already run.
    ''' </summary>
    Private mBDUltSP As Int16
    ''' <summary>
    ''' The label of the database family chosen through CR_ClasseBD. It starts empty and keeps its
    ''' last label when a later class value matches none of the five listed cases.
    ''' </summary>
    Private mModeloBD As String = ""
    ''' <summary>
    ''' Reset to False at the start of every CR_Inicializa. A failed re-initialization therefore
    ''' blocks CR_ExecSrvPack even after an earlier success.
    ''' </summary>
    Private mInicializado As Boolean
#End Region
    ''' <summary>
    ''' Only runs the base constructor, so every field starts at its default. mInicializado is False
    ''' and mBDVersao and mBDUltSP are 0 until CR_Inicializa runs, and CR_ExecSrvPack refuses every
    ''' step before that call.
    ''' </summary>
    Sub New()
        MyBase.New()

    End Sub

#Region "Propriedades"
    ''' <summary>
    ''' Replacing the connection after initialization does not update oFAD or the Access DAO handle.
    ''' Call CR_Inicializa again to refresh them.
    ''' </summary>
    Public Property CR_Conexao As Connection
        Get
            ' Returns the stored connection object itself. It is the same object CR_Inicializa
            ' checks for Nothing and whose connection string it copies into oFAD.
            CR_Conexao = mHdlADO
        End Get
        Set(ByVal value As Connection)
            ' Only the reference is stored, and nothing is opened or checked here. A Nothing value
            ' is accepted and reported later by CR_Inicializa as a missing connection.
            mHdlADO = value
        End Set
    End Property
    ''' <summary>
    ''' Trimmed, so a value of only spaces counts as missing in CR_Inicializa.
    ''' </summary>
    Public WriteOnly Property CR_Versao() As String
        Set(ByVal pVersao As String)
            mVersao = Trim(pVersao)
            ' The same trimmed text is also placed in gsVersao, so both hold identical values
            ' after every assignment through this property.
            gsVersao = mVersao
        End Set
    End Property
    ''' <summary>
    ''' The trimmed data tablespace name goes straight into gsTSDADOS with no check, so a value of
    ''' only spaces is stored as an empty string.
    ''' </summary>
    Public WriteOnly Property CR_TableSpaceDados() As String
        Set(ByVal pNome As String)
            gsTSDADOS = Trim(pNome)
        End Set
    End Property
    ''' <summary>
    ''' Handled the same way as the data tablespace, but the trimmed name goes into gsTSINDEX.
    ''' </summary>
    Public WriteOnly Property CR_TableSpaceIndex() As String
        Set(ByVal pNome As String)
            gsTSINDEX = Trim(pNome)
        End Set
    End Property
    ''' <summary>
    ''' mClasseBD takes any value passed in. An unlisted value leaves mModeloBD unchanged.
    ''' </summary>
    Public WriteOnly Property CR_ClasseBD() As Int16
        Set(ByVal pModelo As Int16)
            ' The stored class drives later choices. CR_Inicializa treats -1 as not set and opens
            ' a DAO handle only for Access, CR_ExecSrvPack adds the column-table text only for SAP
            ' HANA, and oFAD receives this same number.
            mClasseBD = pModelo
            ' Maps the class number to a readable label in mModeloBD. The five cases compare
            ' against the enum members, so any other number falls through without a label change.
            Select Case mClasseBD
                Case eEnumClasseBD.eceCDAccess
                    mModeloBD = "ACCESS"
                Case eEnumClasseBD.eceCDOracle  'modelo Oracle
                    mModeloBD = "ORACLE"
                Case eEnumClasseBD.eceCDSQLS
                    mModeloBD = "SQL SERVER"
                Case eEnumClasseBD.eceCDPostgres
                    mModeloBD = "POSTGRESQL"
                Case eEnumClasseBD.eceCDHana
                    mModeloBD = "SAP HANA"
            End Select

        End Set
    End Property
    ''' <summary>
    ''' CR_ExecSrvPack writes this on every path and returns True only when it is empty. A
    ''' successful CR_Inicializa does not write it, so read it only after a False result.
    ''' </summary>
    Public ReadOnly Property CR_MsgErro() As String
        Get
            CR_MsgErro = mMsgErro
        End Get
    End Property
    ''' <summary>
    ''' Returns mBDVersao as left by the last version check: 0 before any check or when no row
    ''' passed the filter, 7 for a refused version, and 763 or 770 when accepted.
    ''' </summary>
    Public ReadOnly Property CR_DBVersao() As Int16
        Get
            CR_DBVersao = mBDVersao
        End Get
    End Property
    ''' <summary>
    ''' 0 when no "SP" marker was found in the version text.
    ''' </summary>
    Public ReadOnly Property CR_DBUltimoServico() As Int16
        Get
            ' Returns the step number read after the "SP" marker. CR_ExecSrvPack refuses a call
            ' whose step number equals this value.
            CR_DBUltimoServico = mBDUltSP
        End Get
    End Property
#End Region
#Region "Inicialização do componente"
    ''' <summary>
    ''' Checks version, class and connection in that order and reports only the first one missing.
    ''' Returns True only when the database version is accepted and oFAD is configured.
    ''' </summary>
    Public Function CR_Inicializa() As Boolean
        ' Any runtime error from here on jumps to TrataErro, which records it and returns False.
        ' That includes errors raised while opening the Access file or querying the version table.
        On Error GoTo TrataErro
        mInicializado = False
        ' The three checks below run only while the earlier value is present, and CR_Inicializa
        ' does not clear mMsgErro on entry. After a True result, CR_MsgErro can therefore still
        ' hold text from an earlier failed call.
        If mVersao = "" Then
            mMsgErro = "Falta versão do produto!"
        Else
            ' A class of -1 counts as not set.
            If mClasseBD = -1 Then
                ' Only -1 counts as not set. Any other number passes this test, including one that
                ' matches no enum member.
                mMsgErro = "Falta classe do Banco de Dados!"
            Else
                If mHdlADO Is Nothing Then
                    ' This test only checks for Nothing, so a connection object that exists but
                    ' cannot run queries still passes. Its failure then surfaces as a runtime
                    ' error during the version check.
                    mMsgErro = "Falta conexão com o Banco de Dados!"
                Else
                    ' Access also needs a DAO handle on the same file. It is opened before the
                    ' version check, shared (not exclusive) and writable.
                    If mClasseBD = eEnumClasseBD.eceCDAccess Then
                        ' The result is kept in mDBQ and used as the database name for
                        ' OpenDatabase. If opening fails, the runtime error goes to TrataErro and
                        ' the call returns False.
                        mDBQ = fGetDBQ(mHdlADO)
                        oDAO = DBEngine6.OpenDatabase(mDBQ, False, False, Nothing)
                        ' Keeps the DAO table definitions collection in Tdfs. Each successful
                        ' Access initialization assigns new handles to oDAO and Tdfs, replacing
                        ' earlier ones.
                        Tdfs = oDAO.TableDefs
                    End If

                    ' The empty branch is intentional: fSPVerificaVersao has already put the
                    ' reason in mMsgErro.
                    If Not fSPVerificaVersao() Then

                    Else
                        ' oFAD is configured only after the version check passes, so it never
                        ' points at a refused database.
                        With oFAD
                            ' oFAD is given the class number here and, on the next line, the
                            ' connection text rather than the connection object itself.
                            .CR_ClasseBD = mClasseBD
                            .CR_StrConexao = mHdlADO.ConnectionString
                        End With

                        ' This is the last statement before the exit label, so a runtime error
                        ' anywhere above leaves the component uninitialized.
                        mInicializado = True
                    End If
                End If
            End If
        End If
CR_Inicializa:
        ' Both the normal path and the error path arrive here, so the result is always the flag.
        ' It is True only when the line that sets it was reached.
        CR_Inicializa = mInicializado
        Exit Function
' The error number and text are kept, with the stage name on a second line.
TrataErro:
        ' The message is the error number in brackets, a dash and the description. For example,
        ' error 5 with description "Invalid procedure call" gives "(5)-Invalid procedure call",
        ' followed by "Inicialização" on the next line.
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
                "Inicialização"
        ' Resume clears the pending error and jumps to the exit label, where the still-False flag
        ' becomes the result.
        Resume CR_Inicializa
    End Function
#End Region
    ''' <summary>
    ''' Reports two progress points, each at step count times pPerc. For example, pCont 3 and pPerc
    ''' 2.5 report 7.5, then 10. pCont is copied into vCont, so the caller's counter is not
    ''' advanced.
    ''' </summary>
    Public Function fConverte(pCont As Int16, pPerc As Double) As Boolean
        ' A runtime error raised by either progress report goes to TrataErro below instead of
        ' ending the call.
        On Error GoTo TrataErro
        Dim Rst As Recordset = New Recordset
        Dim sSql As String = ""
        Dim sMsg As String = ""
        Dim vMsgErr As String = ""
        Dim vCont As Int16 = pCont
        Dim Reentrada As Int16 = 0
        ''===================
        ''Convertendo Dados Iniciais 
        ''=============================================================
        If oProg.CR_SetProgresso("Convertendo Dados iniciais", vCont * pPerc) Then
        End If
        ''=========================================================
        ''====================
        ''Convertendo Tabelas Referência
        ''=============================================================
        vCont += 1
        ' Incremented first so this report is one step past the first.
        If oProg.CR_SetProgresso("Convertendo Tab. Referência", vCont * pPerc) Then
        End If
        ''=============================================================
        fConverte = True
' The handler's No path leaves through this label, so the function exits with False and the
' message already stored.
CR_Converte:
        Exit Function
' On an error the user decides whether to go on. Continuing can still reach the line that sets the
' result to True.
TrataErro:
        ' Reentrada starts at 0, so this shortcut applies only when it equals 1. In that case the
        ' error is skipped silently, with no prompt and no message.
        If Reentrada = 1 Then
            Resume Next
        End If
        ' Adds the process label from sMsg and the SQL text from sSql on their own lines, so both
        ' the prompt and CR_MsgErro show the failing context.
        vMsgErr = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
            "Processo: " & sMsg & vbCrLf & sSql
        ' On Yes, execution resumes at the statement after the one that failed.
        If MsgBox6(vMsgErr & "!" & "Continua atualização?", vbYesNo, "Confirmação") = vbYes Then
            ' The prompt is modal through MsgBox6, so the whole conversion waits on the user's
            ' answer before going on.
            Resume Next
        End If
        ' On No, the function returns False with the error text in CR_MsgErro.
        fConverte = False
        mMsgErro = vMsgErr
        ' Resume clears the error state before leaving through the exit label with the False
        ' result already set.
        Resume CR_Converte
    End Function
#Region "Execução de Service Pack"
    ''' <summary>
    ''' Runs one numbered update step and returns True only when its message is empty. The guards
    ''' run in order, and the first one that fails sets the message.
    ''' </summary>
    Public Function CR_ExecSrvPack(pNroSP As Int16) As Boolean
        ' A component that was never initialized, or whose last CR_Inicializa failed, stops here
        ' before any version test or step runs.
        If Not mInicializado Then
            mMsgErro = "Componente não foi inicializado!"
        ElseIf pNroSP = mBDUltSP Then
            mMsgErro = "Esta atualização já foi executada!"
        ElseIf mBDVersao < 760 Then
            mMsgErro = "Versão do Banco muito antiga: " & mBDVersao & "!"
        Else
            ' Cleared on every call so a previous SAP HANA run does not carry over. It must be set
            ' before any step runs.
            mTableComplemento = ""
            ' SAP HANA tables are created as column tables. The steps read this text to build that
            ' form of the statement.
            If mClasseBD = eEnumClasseBD.eceCDHana Then
                ' Every class other than SAP HANA leaves the text empty, so the steps receive no
                ' extra word in their table statements.
                mTableComplemento = " COLUMN "
            End If
            ' Each step function returns text that is empty on success. It is stored straight into
            ' mMsgErro and decides the result at the end of this function.
            Select Case pNroSP
                ' Runs steps 01 to 39 in order and stops at the first step that returns a
                ' non-empty message. Later steps depend on earlier ones, so keep the order.
                Case 1
                    ' The first link of the chain. Its message is stored even when it fails, so a
                    ' failure here skips all 38 later steps.
                    mMsgErro = Pack2.fSvcPack01()
                    ' Trimmed, so a message of only spaces still lets the chain continue.
                    If Trim(mMsgErro) = "" Then
                        ' Each following test runs the next step only while the previous steps
                        ' left an empty or blank message. The first message with visible text
                        ' stops the chain and is what the caller sees.
                        mMsgErro = Pack2.fSvcPack02()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack03()
                    End If
                    If Trim(mMsgErro) = "" Then
                        ' Step 04 lives in Pack1 while its neighbours live in Pack2. Each Case
                        ' must name the module that actually holds the step.
                        mMsgErro = Pack1.fSvcPack04()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack05()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack06()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack07()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack08()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack09()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack10()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack11()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack12()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack13()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack14()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack15()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack16()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack17()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack18()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack19()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack20()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack21()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack22()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack23()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack24()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack25()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack26()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack27()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack28()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack29()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack30()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack31()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack32()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack33()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack34()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack35()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack36()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack37()
                    End If
                    If Trim(mMsgErro) = "" Then
                        mMsgErro = Pack2.fSvcPack38()
                    End If
                    If Trim(mMsgErro) = "" Then
                        ' After this last link, mMsgErro holds the message of the last step that
                        ' ran. Only a truly empty string there makes the call return True.
                        mMsgErro = Pack2.fSvcPack39()
                    End If
                ' From here down, each number runs only its own step, without the steps before it.
                Case 2
                    ' Calling 2 directly runs the same function the chain in case 1 calls second.
                    ' Nothing here checks whether step 01 has already run.
                    mMsgErro = Pack2.fSvcPack02()
                Case 3
                    mMsgErro = Pack2.fSvcPack03()
                Case 4
                    ' Matches the chain in case 1, where step 04 also comes from Pack1.
                    mMsgErro = Pack1.fSvcPack04()
                Case 5
                    mMsgErro = Pack2.fSvcPack05()
                Case 6
                    mMsgErro = Pack2.fSvcPack06()
                Case 7
                    mMsgErro = Pack2.fSvcPack07()
                Case 8
                    mMsgErro = Pack2.fSvcPack08()
                Case 9
                    mMsgErro = Pack2.fSvcPack09()
                Case 10
                    mMsgErro = Pack2.fSvcPack10()
                Case 11
                    mMsgErro = Pack2.fSvcPack11()
                Case 12
                    mMsgErro = Pack2.fSvcPack12()
                Case 13
                    mMsgErro = Pack2.fSvcPack13()
                Case 14
                    mMsgErro = Pack2.fSvcPack14()
                Case 15
                    mMsgErro = Pack2.fSvcPack15()
                Case 16
                    mMsgErro = Pack2.fSvcPack16()
                Case 17
                    mMsgErro = Pack2.fSvcPack17()
                Case 18
                    mMsgErro = Pack2.fSvcPack18()
                Case 19
                    mMsgErro = Pack2.fSvcPack19()
                Case 20
                    mMsgErro = Pack2.fSvcPack20()
                Case 21
                    mMsgErro = Pack2.fSvcPack21()
                Case 22
                    mMsgErro = Pack2.fSvcPack22()
                Case 23
                    mMsgErro = Pack2.fSvcPack23()
                Case 24
                    mMsgErro = Pack2.fSvcPack24()
                Case 25
                    mMsgErro = Pack2.fSvcPack25()
                Case 26
                    mMsgErro = Pack2.fSvcPack26()
                Case 27
                    mMsgErro = Pack2.fSvcPack27()
                Case 28
                    mMsgErro = Pack2.fSvcPack28()
                Case 29
                    mMsgErro = Pack2.fSvcPack29()
                Case 30
                    mMsgErro = Pack2.fSvcPack30()
                Case 31
                    mMsgErro = Pack2.fSvcPack31()
                Case 32
                    mMsgErro = Pack2.fSvcPack32()
                Case 33
                    mMsgErro = Pack2.fSvcPack33()
                Case 34
                    mMsgErro = Pack2.fSvcPack34()
                Case 35
                    mMsgErro = Pack2.fSvcPack35()
                Case 36
                    mMsgErro = Pack2.fSvcPack36()
                Case 37
                    mMsgErro = Pack2.fSvcPack37()
                Case 38
                    mMsgErro = Pack2.fSvcPack38()
                Case 39
                    mMsgErro = Pack2.fSvcPack39()
                Case 500
                    ' The numbers from 500 through 723 call Pack1 functions.
                    mMsgErro = Pack1.fSvcPack500()
                Case 501
                    mMsgErro = Pack1.fSvcPack501()
                Case 502
                    mMsgErro = Pack1.fSvcPack502()
                Case 503
                    mMsgErro = Pack1.fSvcPack503()
                Case 504
                    mMsgErro = Pack1.fSvcPack504()
                Case 505
                    mMsgErro = Pack1.fSvcPack505()
                Case 506
                    mMsgErro = Pack1.fSvcPack506()
                Case 507
                    mMsgErro = Pack1.fSvcPack507()
                Case 508
                    mMsgErro = Pack1.fSvcPack508()
                Case 509
                    mMsgErro = Pack1.fSvcPack509()
                Case 510
                    mMsgErro = Pack1.fSvcPack510()
                Case 511
                    mMsgErro = Pack1.fSvcPack511()
                Case 512
                    mMsgErro = Pack1.fSvcPack512()
                Case 513
                    mMsgErro = Pack1.fSvcPack513()
                Case 514
                    mMsgErro = Pack1.fSvcPack514()
                Case 515
                    mMsgErro = Pack1.fSvcPack515()
                Case 516
                    mMsgErro = Pack1.fSvcPack516()
                Case 517
                    mMsgErro = Pack1.fSvcPack517()
                Case 518
                    mMsgErro = Pack1.fSvcPack518()
                Case 519
                    mMsgErro = Pack1.fSvcPack519()
                Case 520
                    mMsgErro = Pack1.fSvcPack520()
                Case 521
                    mMsgErro = Pack1.fSvcPack521()
                Case 522
                    mMsgErro = Pack1.fSvcPack522()
                Case 523
                    mMsgErro = Pack1.fSvcPack523()
                Case 524
                    mMsgErro = Pack1.fSvcPack524()
                Case 525
                    mMsgErro = Pack1.fSvcPack525()
                Case 526
                    mMsgErro = Pack1.fSvcPack526()
                Case 527
                    mMsgErro = Pack1.fSvcPack527()
                Case 528
                    mMsgErro = Pack1.fSvcPack528()
                Case 529
                    mMsgErro = Pack1.fSvcPack529()
                Case 530
                    mMsgErro = Pack1.fSvcPack530()
                Case 531
                    mMsgErro = Pack1.fSvcPack531()
                Case 532
                    mMsgErro = Pack1.fSvcPack532()
                Case 533
                    mMsgErro = Pack1.fSvcPack533()
                Case 534
                    mMsgErro = Pack1.fSvcPack534()
                Case 535
                    mMsgErro = Pack1.fSvcPack535()
                Case 536
                    mMsgErro = Pack1.fSvcPack536()
                Case 537
                    mMsgErro = Pack1.fSvcPack537()
                Case 538
                    mMsgErro = Pack1.fSvcPack538()
                Case 539
                    mMsgErro = Pack1.fSvcPack539()
                Case 540
                    mMsgErro = Pack1.fSvcPack540()
                Case 541
                    mMsgErro = Pack1.fSvcPack541()
                Case 542
                    mMsgErro = Pack1.fSvcPack542()
                Case 543
                    mMsgErro = Pack1.fSvcPack543()
                Case 544
                    mMsgErro = Pack1.fSvcPack544()
                Case 545
                    mMsgErro = Pack1.fSvcPack545()
                Case 546
                    mMsgErro = Pack1.fSvcPack546()
                Case 547
                    mMsgErro = Pack1.fSvcPack547()
                Case 548
                    mMsgErro = Pack1.fSvcPack548()
                Case 549
                    mMsgErro = Pack1.fSvcPack549()
                Case 550
                    mMsgErro = Pack1.fSvcPack550()
                Case 551
                    mMsgErro = Pack1.fSvcPack551()
                Case 552
                    mMsgErro = Pack1.fSvcPack552()
                Case 553
                    mMsgErro = Pack1.fSvcPack553()
                Case 554
                    mMsgErro = Pack1.fSvcPack554()
                Case 555
                    mMsgErro = Pack1.fSvcPack555()
                Case 556
                    mMsgErro = Pack1.fSvcPack556()
                Case 557
                    mMsgErro = Pack1.fSvcPack557()
                Case 558
                    mMsgErro = Pack1.fSvcPack558()
                Case 559
                    mMsgErro = Pack1.fSvcPack559()
                Case 560
                    mMsgErro = Pack1.fSvcPack560()
                Case 561
                    mMsgErro = Pack1.fSvcPack561()
                Case 562
                    mMsgErro = Pack1.fSvcPack562()
                Case 563
                    mMsgErro = Pack1.fSvcPack563()
                Case 564
                    mMsgErro = Pack1.fSvcPack564()
                Case 565
                    mMsgErro = Pack1.fSvcPack565()
                Case 566
                    mMsgErro = Pack1.fSvcPack566()
                Case 567
                    mMsgErro = Pack1.fSvcPack567()
                Case 568
                    mMsgErro = Pack1.fSvcPack568()
                Case 569
                    mMsgErro = Pack1.fSvcPack569()
                Case 570
                    mMsgErro = Pack1.fSvcPack570()
                Case 571
                    mMsgErro = Pack1.fSvcPack571()
                Case 572
                    mMsgErro = Pack1.fSvcPack572()
                Case 573
                    mMsgErro = Pack1.fSvcPack573()
                Case 574
                    mMsgErro = Pack1.fSvcPack574()
                Case 575
                    mMsgErro = Pack1.fSvcPack575()
                Case 576
                    mMsgErro = Pack1.fSvcPack576()
                Case 577
                    mMsgErro = Pack1.fSvcPack577()
                Case 578
                    mMsgErro = Pack1.fSvcPack578()
                Case 579
                    mMsgErro = Pack1.fSvcPack579()
                Case 580
                    mMsgErro = Pack1.fSvcPack580()
                Case 581
                    mMsgErro = Pack1.fSvcPack581()
                Case 582
                    mMsgErro = Pack1.fSvcPack582()
                Case 583
                    mMsgErro = Pack1.fSvcPack583()
                Case 584
                    mMsgErro = Pack1.fSvcPack584()
                Case 585
                    mMsgErro = Pack1.fSvcPack585()
                Case 586
                    mMsgErro = Pack1.fSvcPack586()
                Case 587
                    mMsgErro = Pack1.fSvcPack587()
                Case 588
                    mMsgErro = Pack1.fSvcPack588()
                Case 589
                    mMsgErro = Pack1.fSvcPack589()
                Case 590
                    mMsgErro = Pack1.fSvcPack590()
                Case 591
                    mMsgErro = Pack1.fSvcPack591()
                Case 592
                    mMsgErro = Pack1.fSvcPack592()
                Case 594
                    mMsgErro = Pack1.fSvcPack594()
                Case 595
                    mMsgErro = Pack1.fSvcPack595()
                Case 596
                    mMsgErro = Pack1.fSvcPack596()
                Case 597
                    mMsgErro = Pack1.fSvcPack597()
                Case 598
                    mMsgErro = Pack1.fSvcPack598()
                Case 599
                    mMsgErro = Pack1.fSvcPack599()
                Case 600
                    mMsgErro = Pack1.fSvcPack600()
                Case 601
                    mMsgErro = Pack1.fSvcPack601()
                Case 602
                    mMsgErro = Pack1.fSvcPack602()
                Case 603
                    mMsgErro = Pack1.fSvcPack603()
                Case 604
                    mMsgErro = Pack1.fSvcPack604()
                Case 605
                    mMsgErro = Pack1.fSvcPack605()
                Case 606
                    mMsgErro = Pack1.fSvcPack606()
                Case 607
                    mMsgErro = Pack1.fSvcPack607()
                Case 608
                    mMsgErro = Pack1.fSvcPack608()
                Case 609
                    mMsgErro = Pack1.fSvcPack609()
                Case 610
                    mMsgErro = Pack1.fSvcPack610()
                Case 611
                    mMsgErro = Pack1.fSvcPack611()
                Case 612
                    mMsgErro = Pack1.fSvcPack612()
                Case 613
                    mMsgErro = Pack1.fSvcPack613()
                Case 614
                    mMsgErro = Pack1.fSvcPack614()
                Case 615
                    mMsgErro = Pack1.fSvcPack615()
                Case 616
                    mMsgErro = Pack1.fSvcPack616()
                Case 617
                    mMsgErro = Pack1.fSvcPack617()
                Case 618
                    mMsgErro = Pack1.fSvcPack618()
                Case 619
                    mMsgErro = Pack1.fSvcPack619()
                Case 620
                    mMsgErro = Pack1.fSvcPack620()
                Case 621
                    mMsgErro = Pack1.fSvcPack621()
                Case 622
                    mMsgErro = Pack1.fSvcPack622()
                Case 623
                    mMsgErro = Pack1.fSvcPack623()
                Case 624
                    mMsgErro = Pack1.fSvcPack624()
                Case 625
                    mMsgErro = Pack1.fSvcPack625()
                Case 626
                    mMsgErro = Pack1.fSvcPack626()
                Case 627
                    mMsgErro = Pack1.fSvcPack627()
                Case 628
                    mMsgErro = Pack1.fSvcPack628()
                Case 629
                    mMsgErro = Pack1.fSvcPack629()
                Case 630
                    mMsgErro = Pack1.fSvcPack630()
                Case 631
                    mMsgErro = Pack1.fSvcPack631()
                Case 632
                    mMsgErro = Pack1.fSvcPack632()
                Case 633
                    mMsgErro = Pack1.fSvcPack633()
                Case 634
                    mMsgErro = Pack1.fSvcPack634()
                Case 635
                    mMsgErro = Pack1.fSvcPack635()
                Case 636
                    mMsgErro = Pack1.fSvcPack636()
                Case 637
                    mMsgErro = Pack1.fSvcPack637()
                Case 638
                    mMsgErro = Pack1.fSvcPack638()
                Case 639
                    mMsgErro = Pack1.fSvcPack639()
                Case 640
                    mMsgErro = Pack1.fSvcPack640()
                Case 641
                    mMsgErro = Pack1.fSvcPack641()
                Case 642
                    mMsgErro = Pack1.fSvcPack642()
                Case 643
                    mMsgErro = Pack1.fSvcPack643()
                Case 644
                    mMsgErro = Pack1.fSvcPack644()
                Case 645
                    mMsgErro = Pack1.fSvcPack645()
                Case 646
                    mMsgErro = Pack1.fSvcPack646()
                Case 647
                    mMsgErro = Pack1.fSvcPack647()
                Case 648
                    mMsgErro = Pack1.fSvcPack648()
                Case 649
                    mMsgErro = Pack1.fSvcPack649()
                Case 650
                    mMsgErro = Pack1.fSvcPack650()
                Case 651
                    mMsgErro = Pack1.fSvcPack651()
                Case 652
                    mMsgErro = Pack1.fSvcPack652()
                Case 653
                    mMsgErro = Pack1.fSvcPack653()
                Case 654
                    mMsgErro = Pack1.fSvcPack654()
                Case 655
                    mMsgErro = Pack1.fSvcPack655()
                Case 656
                    mMsgErro = Pack1.fSvcPack656()
                Case 657
                    mMsgErro = Pack1.fSvcPack657()
                Case 658
                    mMsgErro = Pack1.fSvcPack658()
                Case 659
                    mMsgErro = Pack1.fSvcPack659()
                Case 660
                    mMsgErro = Pack1.fSvcPack660()
                Case 661
                    mMsgErro = Pack1.fSvcPack661()
                Case 662
                    mMsgErro = Pack1.fSvcPack662()
                Case 663
                    mMsgErro = Pack1.fSvcPack663()
                Case 664
                    mMsgErro = Pack1.fSvcPack664()
                Case 665
                    mMsgErro = Pack1.fSvcPack665()
                Case 666
                    mMsgErro = Pack1.fSvcPack666()
                Case 667
                    mMsgErro = Pack1.fSvcPack667()
                Case 668
                    mMsgErro = Pack1.fSvcPack668()
                Case 669
                    mMsgErro = Pack1.fSvcPack669()
                Case 670
                    mMsgErro = Pack1.fSvcPack670()
                Case 671
                    mMsgErro = Pack1.fSvcPack671()
                Case 672
                    mMsgErro = Pack1.fSvcPack672()
                Case 673
                    mMsgErro = Pack1.fSvcPack673()
                Case 674
                    mMsgErro = Pack1.fSvcPack674()
                Case 675
                    mMsgErro = Pack1.fSvcPack675()
                Case 676
                    mMsgErro = Pack1.fSvcPack676()
                Case 677
                    mMsgErro = Pack1.fSvcPack677()
                Case 678
                    mMsgErro = Pack1.fSvcPack678()
                Case 679
                    mMsgErro = Pack1.fSvcPack679()
                Case 680
                    mMsgErro = Pack1.fSvcPack680()
                Case 681
                    mMsgErro = Pack1.fSvcPack681()
                Case 682
                    mMsgErro = Pack1.fSvcPack682()
                Case 683
                    mMsgErro = Pack1.fSvcPack683()
                Case 684
                    mMsgErro = Pack1.fSvcPack684()
                Case 685
                    mMsgErro = Pack1.fSvcPack685()
                Case 686
                    mMsgErro = Pack1.fSvcPack686()
                Case 687
                    mMsgErro = Pack1.fSvcPack687()
                Case 688
                    mMsgErro = Pack1.fSvcPack688()
                Case 689
                    mMsgErro = Pack1.fSvcPack689()
                Case 690
                    mMsgErro = Pack1.fSvcPack690()
                Case 691
                    mMsgErro = Pack1.fSvcPack691()
                Case 692
                    mMsgErro = Pack1.fSvcPack692()
                Case 693
                    mMsgErro = Pack1.fSvcPack693()
                Case 694
                    mMsgErro = Pack1.fSvcPack694()
                Case 695
                    mMsgErro = Pack1.fSvcPack695()
                Case 696
                    mMsgErro = Pack1.fSvcPack696()
                Case 697
                    mMsgErro = Pack1.fSvcPack697()
                Case 698
                    mMsgErro = Pack1.fSvcPack698()
                Case 699
                    mMsgErro = Pack1.fSvcPack699()
                Case 700
                    mMsgErro = Pack1.fSvcPack700()
                Case 701
                    mMsgErro = Pack1.fSvcPack701()
                Case 702
                    mMsgErro = Pack1.fSvcPack702()
                Case 703
                    mMsgErro = Pack1.fSvcPack703()
                Case 704
                    mMsgErro = Pack1.fSvcPack704()
                Case 705
                    mMsgErro = Pack1.fSvcPack705()
                Case 706
                    mMsgErro = Pack1.fSvcPack706()
                Case 707
                    mMsgErro = Pack1.fSvcPack707()
                Case 708
                    mMsgErro = Pack1.fSvcPack708()
                Case 709
                    mMsgErro = Pack1.fSvcPack709()
                Case 710
                    mMsgErro = Pack1.fSvcPack710()
                Case 711
                    mMsgErro = Pack1.fSvcPack711()
                Case 712
                    mMsgErro = Pack1.fSvcPack712()
                Case 713
                    mMsgErro = Pack1.fSvcPack713()
                Case 714
                    mMsgErro = Pack1.fSvcPack714()
                Case 715
                    mMsgErro = Pack1.fSvcPack715()
                Case 716
                    mMsgErro = Pack1.fSvcPack716()
                Case 717
                    mMsgErro = Pack1.fSvcPack717()
                Case 718
                    mMsgErro = Pack1.fSvcPack718()
                Case 719
                    mMsgErro = Pack1.fSvcPack719()
                Case 720
                    mMsgErro = Pack1.fSvcPack720()
                Case 721
                    mMsgErro = Pack1.fSvcPack721()
                Case 722
                    mMsgErro = Pack1.fSvcPack722()
                Case 723
                    mMsgErro = Pack1.fSvcPack723()
                Case 724
                    ' From 724 on, the calls go to Pack2 functions.
                    mMsgErro = Pack2.fSvcPack724()
                Case 725
                    mMsgErro = Pack2.fSvcPack725()
                Case 726
                    mMsgErro = Pack2.fSvcPack726()
                Case 727
                    mMsgErro = Pack2.fSvcPack727()
                Case 728
                    mMsgErro = Pack2.fSvcPack728()
                Case 729
                    mMsgErro = Pack2.fSvcPack729()
                Case 730
                    mMsgErro = Pack2.fSvcPack730()
                Case 731
                    mMsgErro = Pack2.fSvcPack731()
                Case 732
                    mMsgErro = Pack2.fSvcPack732()
                Case 733
                    mMsgErro = Pack2.fSvcPack733()
                Case 734
                    mMsgErro = Pack2.fSvcPack734()
                Case 735
                    ' Step 735 is in Pack1 even though the steps around it are in Pack2.
                    mMsgErro = Pack1.fSvcPack735()
                Case 736
                    mMsgErro = Pack2.fSvcPack736()
                Case 737
                    mMsgErro = Pack2.fSvcPack737()
                Case 738
                    mMsgErro = Pack2.fSvcPack738()
                Case 739
                    mMsgErro = Pack2.fSvcPack739()
                Case 740
                    mMsgErro = Pack2.fSvcPack740()
                Case 741
                    mMsgErro = Pack2.fSvcPack741()
                Case 742
                    mMsgErro = Pack2.fSvcPack742()
                Case 743
                    mMsgErro = Pack2.fSvcPack743()
                Case 744
                    mMsgErro = Pack2.fSvcPack744()
                Case 745
                    mMsgErro = Pack2.fSvcPack745()
                Case 746
                    mMsgErro = Pack2.fSvcPack746()
                Case 748
                    mMsgErro = Pack2.fSvcPack748()
                ' Case order has no effect here because each number appears only once.
                Case 747
                    mMsgErro = Pack2.fSvcPack747()
                Case 749
                    mMsgErro = Pack2.fSvcPack749()
                Case 750
                    mMsgErro = Pack2.fSvcPack750()
                Case 751
                    mMsgErro = Pack2.fSvcPack751()
                Case 752
                    mMsgErro = Pack2.fSvcPack752()
                Case 753
                    mMsgErro = Pack2.fSvcPack753()
                Case 754
                    mMsgErro = Pack2.fSvcPack754()
                Case 755
                    mMsgErro = Pack2.fSvcPack755()
                Case 756
                    mMsgErro = Pack2.fSvcPack756()
                Case 757
                    mMsgErro = Pack2.fSvcPack757()
                Case 758
                    mMsgErro = Pack2.fSvcPack758()
                Case 759
                    mMsgErro = Pack2.fSvcPack759()
                Case 760
                    mMsgErro = Pack2.fSvcPack760()
                Case 761
                    mMsgErro = Pack2.fSvcPack761()
                Case 762
                    mMsgErro = Pack2.fSvcPack762()
                Case 763
                    mMsgErro = Pack2.fSvcPack763()
                Case 764
                    mMsgErro = Pack2.fSvcPack764()
                Case 765
                    mMsgErro = Pack2.fSvcPack765()
                Case 766
                    mMsgErro = Pack2.fSvcPack766()
                Case 767
                    mMsgErro = Pack2.fSvcPack767()
                Case 768
                    mMsgErro = Pack2.fSvcPack768()
                Case 769
                    mMsgErro = Pack2.fSvcPack769()
                Case 770
                    mMsgErro = Pack2.fSvcPack770()
                Case 771
                    mMsgErro = Pack2.fSvcPack771()
                Case 772
                    mMsgErro = Pack2.fSvcPack772()
                Case 773
                    mMsgErro = Pack2.fSvcPack773()
                Case 774
                    mMsgErro = Pack2.fSvcPack774()
                Case 775
                    mMsgErro = Pack2.fSvcPack775()
                Case 776
                    mMsgErro = Pack2.fSvcPack776()
                Case 777
                    mMsgErro = Pack2.fSvcPack777()
                Case 778
                    mMsgErro = Pack2.fSvcPack778()
                Case 779
                    mMsgErro = Pack2.fSvcPack779()
                Case 780
                    mMsgErro = Pack2.fSvcPack780()
                Case 781
                    mMsgErro = Pack2.fSvcPack781()
                Case 782
                    mMsgErro = Pack2.fSvcPack782()
                Case 783
                    mMsgErro = Pack2.fSvcPack783()
                Case 784
                    mMsgErro = Pack2.fSvcPack784()
                Case 785
                    mMsgErro = Pack2.fSvcPack785()
                Case 786
                    mMsgErro = Pack2.fSvcPack786()
                Case 787
                    mMsgErro = Pack2.fSvcPack787()
                Case 788
                    mMsgErro = Pack2.fSvcPack788()
                Case 789
                    mMsgErro = Pack2.fSvcPack789()
                Case 790
                    mMsgErro = Pack2.fSvcPack790()
                Case 791
                    mMsgErro = Pack2.fSvcPack791()
                Case 792
                    mMsgErro = Pack2.fSvcPack792()
                Case 793
                    mMsgErro = Pack2.fSvcPack793()
                Case 794
                    mMsgErro = Pack2.fSvcPack794()
                Case 795
                    mMsgErro = Pack2.fSvcPack795()
                Case 796
                    mMsgErro = Pack2.fSvcPack796()
                Case 797
                    mMsgErro = Pack2.fSvcPack797()
                Case 798
                    mMsgErro = Pack2.fSvcPack798()
                Case 799
                    mMsgErro = Pack2.fSvcPack799()
                Case 800
                    mMsgErro = Pack2.fSvcPack800()
                Case 801
                    mMsgErro = Pack2.fSvcPack801()
                Case 802
                    mMsgErro = Pack2.fSvcPack802()
                Case 803
                    mMsgErro = Pack2.fSvcPack803()
                Case 804
                    mMsgErro = Pack2.fSvcPack804()
                Case 805
                    mMsgErro = Pack2.fSvcPack805()
                Case 806
                    mMsgErro = Pack2.fSvcPack806()
                Case 807
                    mMsgErro = Pack2.fSvcPack807()
                Case 808
                    mMsgErro = Pack2.fSvcPack808()
                Case 809
                    mMsgErro = Pack2.fSvcPack809()
                Case 810
                    mMsgErro = Pack2.fSvcPack810()
                Case 811
                    mMsgErro = Pack2.fSvcPack811()
                Case 812
                    mMsgErro = Pack2.fSvcPack812()
                Case 813
                    mMsgErro = Pack2.fSvcPack813()
                Case 814
                    mMsgErro = Pack2.fSvcPack814()
                Case 815
                    mMsgErro = Pack2.fSvcPack815()
                Case 816
                    mMsgErro = Pack2.fSvcPack816()
                Case 817
                    mMsgErro = Pack2.fSvcPack817()
                Case 818
                    mMsgErro = Pack2.fSvcPack818()
                Case 819
                    mMsgErro = Pack2.fSvcPack819()
                Case 820
                    mMsgErro = Pack2.fSvcPack820()
                Case 821
                    mMsgErro = Pack2.fSvcPack821()
                Case 822
                    mMsgErro = Pack2.fSvcPack822()
                Case 823
                    mMsgErro = Pack2.fSvcPack823()
                Case 824
                    mMsgErro = Pack2.fSvcPack824()
                Case 825
                    mMsgErro = Pack2.fSvcPack825()
                Case 826
                    mMsgErro = Pack2.fSvcPack826()
                Case 827
                    mMsgErro = Pack2.fSvcPack827()
                Case 828
                    mMsgErro = Pack2.fSvcPack828()
                Case 829
                    mMsgErro = Pack2.fSvcPack829()
                Case 830
                    mMsgErro = Pack2.fSvcPack830()
                ' Both numbers run fSvcPack832, which runs fSvcPack831 before its own menu rows.
                Case 831, 832
                    mMsgErro = Pack2.fSvcPack832()
                Case 833
                    mMsgErro = Pack2.fSvcPack833()
                Case 834
                    mMsgErro = Pack2.fSvcPack834()
                Case 835
                    mMsgErro = Pack2.fSvcPack835()
                Case 837
                    ' There is no Case 836, so that number reaches Case Else and is reported as
                    ' invalid.
                    mMsgErro = Pack2.fSvcPack837()
                Case 838
                    mMsgErro = Pack2.fSvcPack838()
                Case 839
                    mMsgErro = Pack2.fSvcPack839()
                Case 840
                    mMsgErro = Pack2.fSvcPack840()
                Case 841
                    mMsgErro = Pack2.fSvcPack841()
                Case 842
                    mMsgErro = Pack2.fSvcPack842()
                Case 843
                    mMsgErro = Pack2.fSvcPack843()
                Case 844
                    mMsgErro = Pack2.fSvcPack844()
                Case 845
                    mMsgErro = Pack2.fSvcPack845()
                Case 846
                    mMsgErro = Pack2.fSvcPack846()
                Case 847
                    mMsgErro = Pack2.fSvcPack847()
                Case 848
                    mMsgErro = Pack2.fSvcPack848()
                Case 849
                    mMsgErro = Pack2.fSvcPack849()
                Case 850
                    mMsgErro = Pack2.fSvcPack850()
                Case 851
                    mMsgErro = Pack2.fSvcPack851()
                Case 852
                    mMsgErro = Pack2.fSvcPack852()
                Case 853
                    mMsgErro = Pack2.fSvcPack853()
                Case 854
                    mMsgErro = Pack2.fSvcPack854()
                Case 855
                    mMsgErro = Pack2.fSvcPack855()
                Case 856
                    mMsgErro = Pack2.fSvcPack856()
                Case 857
                    mMsgErro = Pack2.fSvcPack857()
                Case 858
                    mMsgErro = Pack2.fSvcPack858()
                Case 859
                    mMsgErro = Pack2.fSvcPack859()
                Case 860
                    mMsgErro = Pack2.fSvcPack860()
                Case 861
                    mMsgErro = Pack2.fSvcPack861()
                Case 862
                    mMsgErro = Pack2.fSvcPack862()
                Case 863
                    mMsgErro = Pack2.fSvcPack863()
                Case 864
                    mMsgErro = Pack2.fSvcPack864()
                Case 865
                    mMsgErro = Pack2.fSvcPack865()
                Case 866
                    mMsgErro = Pack2.fSvcPack866()
                Case 867
                    mMsgErro = Pack2.fSvcPack867()
                Case 868
                    mMsgErro = Pack2.fSvcPack868()
                Case 869
                    mMsgErro = Pack2.fSvcPack869()
                Case 870
                    mMsgErro = Pack2.fSvcPack870()
                Case 871
                    mMsgErro = Pack2.fSvcPack871()
                Case 872
                    mMsgErro = Pack2.fSvcPack872()
                Case 873
                    mMsgErro = Pack2.fSvcPack873()
                Case 874
                    mMsgErro = Pack2.fSvcPack874()
                Case 875
                    mMsgErro = Pack2.fSvcPack875()
                Case 876
                    mMsgErro = Pack2.fSvcPack876()
                Case 877
                    mMsgErro = Pack2.fSvcPack877()
                Case 878
                    mMsgErro = Pack2.fSvcPack878()
                Case 880
                    mMsgErro = Pack2.fSvcPack880()
                Case 888
                    ' 888 and 900 stand alone after the run ending at 880, so 881 to 887 and 889
                    ' to 899 are reported as invalid.
                    mMsgErro = Pack2.fSvcPack888()
                Case 900
                    mMsgErro = Pack2.fSvcPack900()
                ' Numbers with no Case, such as 593 or 879, end up here.
                Case Else
                    ' Setting a message here makes the call return False without running any step
                    ' against the database.
                    mMsgErro = "Número da Atualização inválido!"
            End Select
        End If

        ' Unlike the chain in case 1, there is no Trim here. A message of only spaces makes the
        ' call return False.
        If mMsgErro = "" Then
            ' True means every guard passed and the selected step, or the whole chain for number
            ' 1, left an empty message.
            CR_ExecSrvPack = True
        Else
            ' The message that caused this result is already in mMsgErro, whether it came from a
            ' guard, a step or Case Else.
            CR_ExecSrvPack = False
        End If
    End Function
#End Region
#Region "Verifica versão do banco"
    ''' <summary>
    ''' Reads DB_VERSAO, picks the latest version entry and sets mBDVersao and mBDUltSP from it.
    ''' Returns False, with the reason in mMsgErro, when there is no usable entry or the version is
    ''' refused.
    ''' </summary>
    Public Function fSPVerificaVersao() As Boolean
        ' Errors from the query, from reading fields, or from converting the step number all go to
        ' TrataErro and end with False.
        On Error GoTo TrataErro
        'rotina que identifica qual versão de base está
        Dim sSql As String = "SELECT * FROM DB_VERSAO WHERE dbvVersao >= '763' ORDER BY dbvVersao DESC"
        ' Filled by Execute below and set to Nothing at TrataExit on every path, including the
        ' error path.
        Dim oRst As Recordset
        ' Holds the position InStr finds for "SP", where 0 means no marker.
        Dim mSvcPackPos As Int16
        ' The numeric tail of the row being inspected in the loop.
        Dim mBDVersaoTmp As Int16
        ' The numeric tail of the current pick. It starts with the first row's value.
        Dim mVersaoTmp As Int16
        ' The chosen version text. It starts as the first, highest-sorted row and is replaced only
        ' by a row with the same first three characters and a larger tail.
        Dim mUltimaVersao As String = ""
        ' False is the default, so every early exit returns False. That includes the error path
        ' and the jump taken for a refused version.
        fSPVerificaVersao = False
        ' Both are reset first, so a failed check never leaves values from an earlier run.
        mBDVersao = 0
        mBDUltSP = 0
        ' The filter compares text, not numbers. '770' and '8' pass because they sort after '763',
        ' while '762' and '7' fail. DESC lists the highest text first, and that row becomes the
        ' initial pick below.
        oRst = mHdlADO.Execute(sSql, , 0)
        ' No row passed the filter, so there is no version to work from.
        If oRst.EOF Then
            ' Only rows passing the text filter count, so a table holding only older versions also
            ' gives this message.
            mMsgErro = "Banco de Dados sem versão!"
        Else
            ' Concatenating with "" turns a Null field into an empty string.
            mUltimaVersao = "" & oRst!dbvVersao
            ' Val reads the leading digits from character 7 onward. A tail of "12" gives 12, while
            ' an empty or non-numeric tail gives 0.
            mVersaoTmp = Val(Mid(("" & oRst!dbvVersao), 7))
            ' The loop starts again at the first row, which ties with itself and is kept. Each
            ' later row can win only through the two tests below.
            Do While Not oRst.EOF
                ' Read the same way as for the first row, so the two values compare on equal
                ' terms. A Null field becomes "" here and gives 0.
                mBDVersaoTmp = Val(Mid(("" & oRst!dbvVersao), 7))
                ' Text order puts a suffix of "9" ahead of "12". The numeric comparison makes 12
                ' win when the first characters are equal.
                If mBDVersaoTmp > mVersaoTmp Then
                    ' Only rows sharing the first three characters with the current pick can
                    ' replace it.
                    If Left(mUltimaVersao, 3) = Left(oRst!dbvVersao, 3) Then
                        ' For example, if the first pick has tail 9, a later row with the same
                        ' first three characters and tail 12 replaces it, and a row after that
                        ' with tail 10 does not.
                        mUltimaVersao = "" & oRst!dbvVersao
                        ' Later rows are now compared against this tail, so the pick only ever
                        ' moves to a larger one.
                        mVersaoTmp = mBDVersaoTmp
                    End If
                End If
                ' Advancing here is what lets the loop reach EOF and stop.
                oRst.MoveNext()
            Loop
            ' Any occurrence of "77" anywhere in the text gives 770. This test runs before the
            ' "763" test, so text containing both gives 770.
            If InStr(mUltimaVersao, "77") Then
                ' InStr returns a position, and any non-zero position counts as True in this test.
                ' For "770SP4" it returns 1.
                mBDVersao = 770
            ElseIf InStr(mUltimaVersao, "763") Then
                ' Reached only when "77" is absent, so this branch covers texts holding "763"
                ' without "77".
                mBDVersao = 763
            Else
                ' Any other version is refused. The function exits with False and mBDVersao set to
                ' 7.
                mBDVersao = 7
                ' The reason is set before the jump, so CR_Inicializa reports it and never
                ' configures oFAD.
                mMsgErro = "Versão muito antiga. Não pode ser atualizada!"
                ' Jumps past the "SP" parsing and the True assignment straight to cleanup, leaving
                ' mBDUltSP at 0.
                GoTo TrataExit
            End If
            ' InStr returns the first occurrence, so the step number is read after the first "SP".
            mSvcPackPos = InStr(mUltimaVersao, "SP")
            ' Without a marker, mBDUltSP stays at the 0 set at the start, and CR_ExecSrvPack then
            ' refuses only a call for step 0.
            If mSvcPackPos <> 0 Then
                ' Reads from two characters past the marker to the end. For example, "SP" at
                ' position 8 means the number is read from position 10, and "SP15" at the end
                ' gives 15. Non-numeric or out-of-range text raises a conversion error, which the
                ' handler turns into a False result.
                mBDUltSP = Mid(mUltimaVersao, mSvcPackPos + 2)
            End If
            ' Reached only after an accepted version and, when a marker is present, a step number
            ' that converted without error.
            fSPVerificaVersao = True
        End If
TrataExit:
        ' Runs on every path, including after the handler, and releases this routine's reference
        ' to the recordset.
        oRst = Nothing
        Exit Function
' A query or conversion error ends with False. mBDVersao and mBDUltSP keep any values already set.
TrataErro:
        ' Uses the same format as CR_Inicializa, with "Verificação" on the second line.
        ' CR_Inicializa then sees False and leaves this text in mMsgErro.
        mMsgErro = "(" & Err.Number & ")-" & Err.Description & vbCrLf &
                    "Verificação"
        ' Resume clears the error and goes to cleanup, so the recordset reference is dropped even
        ' after a failure.
        Resume TrataExit
    End Function
#End Region
End Class
