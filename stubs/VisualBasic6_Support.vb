' Stand-in for VisualBasic6_Support.Screen6, the VB6 Screen object. It reports the primary screen
' in pixels, the unit of the form sizes the callers centre against (SPTablespace Form_Load).
Option Strict Off
Option Explicit On

Namespace VisualBasic6_Support

    Public NotInheritable Class Screen6

        Public Shared ReadOnly Property Width As Integer
            Get
                Return Screen.PrimaryScreen.Bounds.Width
            End Get
        End Property

        Public Shared ReadOnly Property Height As Integer
            Get
                Return Screen.PrimaryScreen.Bounds.Height
            End Get
        End Property

    End Class

End Namespace
