<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SPTablespace
    Inherits VBLibrary.VB6Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SPTablespace))
        Me.Picture1 = New VBLibrary.VB6PictureBox()
        Me.Label1 = New VBLibrary.VB6Label()
        Me.Label4 = New VBLibrary.VB6Label()
        Me.frTabSpc = New VBLibrary.VB6Frame()
        Me.txTblSpcIdx = New VBLibrary.VB6TextBox()
        Me.txTblSpcData = New VBLibrary.VB6TextBox()
        Me.Label3 = New VBLibrary.VB6Label()
        Me.Label2 = New VBLibrary.VB6Label()
        Me.cmdCancela = New VBLibrary.VB6CommandButton()
        Me.cmdContinua = New VBLibrary.VB6CommandButton()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me.frTabSpc.SuspendLayout()
        Me.SuspendLayout()
        '
        'Picture1
        '
        Me.Picture1.Align = VBLibrary.VBRUN.AlignConstants.vbAlignTop
        Me.Picture1.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Picture1.BackColor = System.Drawing.SystemColors.Window
        Me.Picture1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Picture1.BorderStyle = VBLibrary.VB6BorderStyleConstants.vbFixedSingle
        Me.Picture1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(255, 101)
        Me.Picture1.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = False
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(221, 69)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Esta é uma atualização para um Banco de Dados ORACLE(r). É necessário informar os" & _
    " nomes das Tablespaces de dados e índices. Em caso de dúvidas, consulte o DBA da " & _
    "instalação."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BackStyle = VBLibrary.VB6BackStyleConstants.vbTransparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Tablespaces"
        '
        'frTabSpc
        '
        Me.frTabSpc.BackColor = System.Drawing.SystemColors.Control
        Me.frTabSpc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frTabSpc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frTabSpc.Location = New System.Drawing.Point(20, 112)
        Me.frTabSpc.Name = "frTabSpc"
        Me.frTabSpc.Size = New System.Drawing.Size(213, 69)
        Me.frTabSpc.TabIndex = 4
        Me.frTabSpc.Text = "Tablespaces"
        '
        'txTblSpcIdx
        '
        Me.txTblSpcIdx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTblSpcIdx.Location = New System.Drawing.Point(56, 44)
        Me.txTblSpcIdx.Name = "txTblSpcIdx"
        Me.txTblSpcIdx.Size = New System.Drawing.Size(149, 19)
        Me.txTblSpcIdx.TabIndex = 1
        '
        'txTblSpcData
        '
        Me.txTblSpcData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txTblSpcData.Location = New System.Drawing.Point(56, 20)
        Me.txTblSpcData.Name = "txTblSpcData"
        Me.txTblSpcData.Size = New System.Drawing.Size(149, 19)
        Me.txTblSpcData.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Dados"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Índices"
        '
        'cmdCancela
        '
        Me.cmdCancela.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancela.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancela.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancela.Location = New System.Drawing.Point(160, 196)
        Me.cmdCancela.Name = "cmdCancela"
        Me.cmdCancela.Size = New System.Drawing.Size(73, 22)
        Me.cmdCancela.TabIndex = 3
        Me.cmdCancela.Text = "Canc&ela"
        '
        'cmdContinua
        '
        Me.AcceptButton = Me.cmdContinua
        Me.cmdContinua.BackColor = System.Drawing.SystemColors.Control
        Me.cmdContinua.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdContinua.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdContinua.Location = New System.Drawing.Point(84, 196)
        Me.cmdContinua.Name = "cmdContinua"
        Me.cmdContinua.Size = New System.Drawing.Size(73, 22)
        Me.cmdContinua.TabIndex = 2
        Me.cmdContinua.Text = "&Continua"
        '
        'SPTablespace
        '
        Me.BorderStyle = VBLibrary.VBRUN.FormBorderStyleConstants.vbFixedSingle
        Me.ClientSize = New System.Drawing.Size(255, 227)
        Me.Icon = Nothing
        Me.Location = New System.Drawing.Point(200, 125)
        Me.MaxButton = False
        Me.MinButton = False
        Me.Name = "SPTablespace"
        Me.StartUpPosition = VBLibrary.VBRUN.StartUpPositionConstants.vbStartUpManual
        Me.Text = "Identificação de Tablespaces"
        Me.Controls.Add(Me.Picture1)
        Me.Picture1.Controls.Add(Me.Label4)
        Me.Picture1.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.frTabSpc)
        Me.frTabSpc.Controls.Add(Me.txTblSpcIdx)
        Me.frTabSpc.Controls.Add(Me.txTblSpcData)
        Me.frTabSpc.Controls.Add(Me.Label3)
        Me.frTabSpc.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdCancela)
        Me.Controls.Add(Me.cmdContinua)
        Me.Controls.SetChildIndex(Me.Picture1, 0)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me.frTabSpc.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents frTabSpc As VBLibrary.VB6Frame
    Public WithEvents txTblSpcIdx As VBLibrary.VB6TextBox
    Public WithEvents txTblSpcData As VBLibrary.VB6TextBox
    Public WithEvents Label3 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents cmdCancela As VBLibrary.VB6CommandButton
    Public WithEvents cmdContinua As VBLibrary.VB6CommandButton
End Class
