' The caller's part: opens the connection, initialises CRServicePack and runs the steps given.
' Usage: Example.exe "<connection string>" <class> <version> [--tsdados=NAME] [--tsindex=NAME] [step ...]
Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        ' Fewer than three arguments returns 2, so a usage error can be told apart from the 1
        ' returned for failures.
        If args.Length < 3 Then
            Console.WriteLine("Usage: Example.exe ""<connection string>"" <class> <version> [--tsdados=NAME] [--tsindex=NAME] [step ...]")
            Return 2
        End If
        Dim oConn As New ADODB.Connection
        oConn.Open(args(0))
        Dim oSP As New ValnoVia.CRServicePack
        oSP.CR_Versao = args(2)
        oSP.CR_ClasseBD = CShort(args(1))
        oSP.CR_Conexao = oConn
        Dim aSteps As New List(Of Short)
        ' Options and step numbers may be mixed in any order, because all of them are read before
        ' CR_Inicializa runs. Substring(10) drops the ten-character prefix.
        For Each sArg In args.Skip(3)
            If sArg.StartsWith("--tsdados=") Then
                oSP.CR_TableSpaceDados = sArg.Substring(10)
            ElseIf sArg.StartsWith("--tsindex=") Then
                oSP.CR_TableSpaceIndex = sArg.Substring(10)
            Else
                aSteps.Add(CShort(sArg))
            End If
        Next
        ' No step runs unless initialisation succeeds.
        If oSP.CR_Inicializa() Then
            Console.WriteLine("CR_Inicializa: True " & oSP.CR_DBVersao & " " & oSP.CR_DBUltimoServico)
        Else
            Console.WriteLine("CR_Inicializa: False " & oSP.CR_MsgErro)
            Return 1
        End If
        Dim iFalhas As Integer = 0
        For Each nStep In aSteps
            ' A failed step does not stop the later ones; steps run in the order given.
            If oSP.CR_ExecSrvPack(nStep) Then
                Console.WriteLine("CR_ExecSrvPack(" & nStep & "): True")
            Else
                iFalhas += 1
                Console.WriteLine("CR_ExecSrvPack(" & nStep & "): False " & oSP.CR_MsgErro)
            End If
        Next
        ' For example, steps 4 and 508 with one failure return 1.
        Return If(iFalhas = 0, 0, 1)
    End Function
End Module
