''' <summary>
''' Dialog asking for data and index tablespace names; callers read CRRotinas.gfTSStatus afterwards,
''' which is True only after Continue with both names filled.
''' </summary>
Friend Class SPTablespace

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub InitializeComponents()
        MyBase.ObjectIsInitializing = True
        InitializeComponent()
        MyBase.ObjectIsInitializing = False
    End Sub

    Private Sub cmdCancela_Click() Handles cmdCancela.Click
        CRRotinas.gfTSStatus = False
        VBLibrary.VB6Methods.Unload6(Me)
    End Sub

    Private Sub cmdContinua_Click() Handles cmdContinua.Click

        On Error Resume Next

        ' Each field is checked in turn and focus goes to the first empty one; text made only of
        ' spaces counts as empty.
        If Trim(txTblSpcData.Text) = "" Then
            VBLibrary.VB6Methods.MsgBox6("Falta nome da Tablespace!", vbCritical, "Crítica")
            txTblSpcData.SetFocus()
            Exit Sub
        End If

        If Trim(txTblSpcIdx.Text) = "" Then
            VBLibrary.VB6Methods.MsgBox6("Falta nome da Tablespace!", vbCritical, "Crítica")
            txTblSpcIdx.SetFocus()
            Exit Sub
        End If

        CRRotinas.gsTSDADOS = Trim(txTblSpcData.Text)
        CRRotinas.gsTSINDEX = Trim(txTblSpcIdx.Text)
        CRRotinas.gfTSStatus = True
        VBLibrary.VB6Methods.Unload6(Me)

    End Sub

    Private Sub Form_Load() Handles MyBase.Load
        ' Centres the form: a screen 768 high and a form 400 high gives a Top of 184.
        Me.Top = (VisualBasic6_Support.Screen6.Height - Me.Height) / 2
        Me.Left = (VisualBasic6_Support.Screen6.Width - Me.Width) / 2
        CRRotinas.gfTSStatus = False
    End Sub
End Class
