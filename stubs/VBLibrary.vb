' Stand-in for the VB6 compatibility library VBLibrary that the files were migrated with: the
' modules VB6Methods and VB6VariantMethods and the attribute VB6ObjectAttribute. Its forms and
' controls are in VBLibrary.Forms.vb, its DAO part in VBLibrary.DAO.vb. Written from the callers,
' over Windows Forms and Mono's Microsoft.VisualBasic, with the members the files use.
Option Strict Off
Option Explicit On

Namespace VBLibrary

    ' Modules, so that a file importing only the namespace VBLibrary calls these unqualified too.
    Public Module VB6Methods

        ' VB6 DoEvents: handles the window messages waiting in the queue.
        Public Sub DoEvents6()
            Application.DoEvents()
        End Sub

        ' VB6 MsgBox: shows the real message box and returns the button the user chose.
        Public Function MsgBox6(ByVal Prompt As Object, ByVal Buttons As MsgBoxStyle, ByVal Title As Object) As MsgBoxResult
            Return Interaction.MsgBox(Prompt, Buttons, Title)
        End Function

        ' VB6 Format. In a VB6 date format "m" is the month, where .NET reads "m" as the minutes;
        ' the callers' date formats ("dd/mm/yyyy", "mm/dd/yyyy") hold no time part, so "m" becomes
        ' "M". A string that holds a date is formatted as that date, as VB6 does; Null gives "".
        ' The week arguments only concern the w/ww tokens, which no caller's format holds.
        Public Function Format6(ByVal Expression As Object, ByVal Style As String, Optional ByVal DayOfWeek As FirstDayOfWeek = FirstDayOfWeek.Sunday, Optional ByVal WeekOfYear As FirstWeekOfYear = FirstWeekOfYear.Jan1) As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If TypeOf Expression Is String AndAlso IsDate(Expression) Then Expression = CDate(Expression)
            If TypeOf Expression Is Date Then Return Strings.Format(Expression, Style.Replace("m"c, "M"c))
            Return Strings.Format(Expression, Style)
        End Function

        ' VB6 Len of a Variant: the number of characters of its text; Null and Nothing count 0.
        Public Function Len6(ByVal Expression As Object) As Integer
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return 0
            Return Len(CStr(Expression))
        End Function

        Public Function Split6(ByVal Expression As String, ByVal Delimiter As String) As String()
            Return Strings.Split(Expression, Delimiter)
        End Function

        ' VB6 Unload: closes the form and frees it, so the default instance (My.Forms) is built
        ' afresh the next time it is used.
        Public Sub Unload6(ByVal Form As Form)
            Form.Close()
            Form.Dispose()
        End Sub

        ' VB6 Timer: seconds since midnight.
        Public Function Timer6() As Single
            Return CSng(DateAndTime.Timer)
        End Function

    End Module

    Public Module VB6VariantMethods

        ' VB6 IsNull: True only for Null (a database null).
        Public Function IsNull6(ByVal Expression As Object) As Boolean
            Return IsDBNull(Expression)
        End Function

        ' VB6 DateAdd on Variants: a Null date gives Null.
        Public Function DateAdd6(ByVal Interval As String, ByVal Number As Double, ByVal DateValue As Object) As Object
            If IsDBNull(DateValue) Then Return DBNull.Value
            Return DateAndTime.DateAdd(Interval, Number, DateValue)
        End Function

    End Module

    ' Marks a class with the ProgId its VB6 object had. Nothing reads it back.
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class VB6ObjectAttribute
        Inherits Attribute

        Public Sub New(ByVal ProgId As String)
        End Sub
    End Class

End Namespace
