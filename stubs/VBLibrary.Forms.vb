' Stand-in for the form and controls of the VB6 compatibility library VBLibrary (VB6Form, VB6PictureBox,
' VB6Label, VB6Frame, VB6TextBox, VB6CommandButton) and the VB6 constants the designer file sets
' (VB6BackStyleConstants, VB6BorderStyleConstants, VBRUN.*), over Windows Forms. Sizes stay in
' pixels, as SPTablespace.Designer.vb gives them.
Option Strict Off
Option Explicit On

Namespace VBLibrary

    Public Enum VB6BackStyleConstants
        vbTransparent = 0
    End Enum

    Public Enum VB6BorderStyleConstants
        vbFixedSingle = 1
    End Enum

    Public Class VB6Form
        Inherits Form

        Private mBorderStyle As VBRUN.FormBorderStyleConstants
        Private mStartUpPosition As VBRUN.StartUpPositionConstants

        ' Set by the derived form while its InitializeComponents runs.
        Protected Property ObjectIsInitializing As Boolean

        ' The derived form builds its controls here (called from its own constructor).
        Protected Overridable Sub InitializeComponents()
        End Sub

        ' VB6 Show: Modal 1 (vbModal) shows the form modally and returns when it is closed,
        ' 0 shows it and returns at once.
        Public Overloads Sub Show(ByVal Modal As Integer, Optional ByVal OwnerForm As IWin32Window = Nothing)
            If Modal = 1 Then
                ShowDialog(OwnerForm)
            Else
                MyBase.Show(OwnerForm)
            End If
        End Sub

        ' A VB6 form closed from its window is unloaded: a modal one is freed here too (Windows
        ' Forms only hides it), so the default instance is built afresh the next time.
        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            Dispose()
        End Sub

        Public Property BorderStyle As VBRUN.FormBorderStyleConstants
            Get
                Return mBorderStyle
            End Get
            Set(ByVal value As VBRUN.FormBorderStyleConstants)
                mBorderStyle = value
                If value = VBRUN.FormBorderStyleConstants.vbFixedSingle Then FormBorderStyle = FormBorderStyle.FixedSingle
            End Set
        End Property

        Public Property MaxButton As Boolean
            Get
                Return MaximizeBox
            End Get
            Set(ByVal value As Boolean)
                MaximizeBox = value
            End Set
        End Property

        Public Property MinButton As Boolean
            Get
                Return MinimizeBox
            End Get
            Set(ByVal value As Boolean)
                MinimizeBox = value
            End Set
        End Property

        Public Property StartUpPosition As VBRUN.StartUpPositionConstants
            Get
                Return mStartUpPosition
            End Get
            Set(ByVal value As VBRUN.StartUpPositionConstants)
                mStartUpPosition = value
                If value = VBRUN.StartUpPositionConstants.vbStartUpManual Then StartPosition = FormStartPosition.Manual
            End Set
        End Property
    End Class

    ' VB6 PictureBox: a box that holds other controls; Align docks it to an edge of the form.
    Public Class VB6PictureBox
        Inherits PictureBox

        Private mAlign As VBRUN.AlignConstants

        Public Property Align As VBRUN.AlignConstants
            Get
                Return mAlign
            End Get
            Set(ByVal value As VBRUN.AlignConstants)
                mAlign = value
                If value = VBRUN.AlignConstants.vbAlignTop Then Dock = DockStyle.Top
            End Set
        End Property

        ' Kept as set; the box does not rescale the controls it holds.
        Public Property AutoScaleMode As AutoScaleMode
    End Class

    Public Class VB6Label
        Inherits Label

        Private mBackStyle As VB6BackStyleConstants

        ' vbTransparent lets what is behind the label show through.
        Public Property BackStyle As VB6BackStyleConstants
            Get
                Return mBackStyle
            End Get
            Set(ByVal value As VB6BackStyleConstants)
                mBackStyle = value
                If value = VB6BackStyleConstants.vbTransparent Then BackColor = Color.Transparent
            End Set
        End Property
    End Class

    Public Class VB6Frame
        Inherits GroupBox
    End Class

    Public Class VB6TextBox
        Inherits TextBox

        Public Sub SetFocus()
            Focus()
        End Sub
    End Class

    Public Class VB6CommandButton
        Inherits Button
    End Class

    Namespace VBRUN

        Public Enum AlignConstants
            vbAlignTop = 1
        End Enum

        Public Enum FormBorderStyleConstants
            vbFixedSingle = 1
        End Enum

        Public Enum StartUpPositionConstants
            vbStartUpManual = 0
        End Enum

    End Namespace

End Namespace
