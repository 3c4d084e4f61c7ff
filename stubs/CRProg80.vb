' Stand-in for the maker's library CRProg80 (not available): the progress window CRProgresso that
' every update step shows (CRRotinas.oProg). The step sets the four CR_i* properties, reports each
' stage through CR_SetProgresso and closes the window with CR_Termina.
Namespace CRProg80

    Public Class CRProgresso

        ' Every caller sets these two to False (or 0); they are kept but change nothing here.
        Public Property CR_iAtivaGlobal As Boolean
        Public Property CR_iPermiteInterromper As Boolean
        Public Property CR_iTituloJanela As String = ""
        Public Property CR_iTituloProcesso As String = ""

        Private mJanela As Form
        Private mLblTitulo As Label
        Private mLblProcesso As Label
        Private mBarra As ProgressBar

        ''' <summary>
        ''' Shows the window (opened, not modal, on the first call after CR_Termina) with the window
        ''' title, the process title, pProcesso and pValor. pValor may pass 100 (for example a count
        ''' times 100); the bar shows it held within 0 to 100. Returns True once the window shows
        ''' the values; Pack1.SvcPack632-633 records its service only when the result is True.
        ''' </summary>
        Public Function CR_SetProgresso(ByVal pProcesso As String, ByVal pValor As Double) As Boolean
            If mJanela Is Nothing Then
                mJanela = New Form
                mJanela.FormBorderStyle = FormBorderStyle.FixedDialog
                mJanela.ControlBox = False
                mJanela.StartPosition = FormStartPosition.CenterScreen
                mJanela.ClientSize = New Size(400, 100)
                mLblTitulo = New Label With {.Location = New Point(12, 10), .Size = New Size(376, 20)}
                mLblProcesso = New Label With {.Location = New Point(12, 36), .Size = New Size(376, 20)}
                mBarra = New ProgressBar With {.Location = New Point(12, 64), .Size = New Size(376, 22), .Minimum = 0, .Maximum = 100}
                mJanela.Controls.Add(mLblTitulo)
                mJanela.Controls.Add(mLblProcesso)
                mJanela.Controls.Add(mBarra)
                mJanela.Show()
            End If
            mJanela.Text = CR_iTituloJanela
            mLblTitulo.Text = CR_iTituloProcesso
            mLblProcesso.Text = pProcesso
            mBarra.Value = CInt(Math.Max(0, Math.Min(100, pValor)))
            mJanela.Refresh()
            Application.DoEvents()
            Return True
        End Function

        ''' <summary>
        ''' Closes the window. Nothing happens when no window is open.
        ''' </summary>
        Public Sub CR_Termina()
            If mJanela IsNot Nothing Then
                mJanela.Close()
                mJanela.Dispose()
                mJanela = Nothing
                Application.DoEvents()
            End If
        End Sub

    End Class

End Namespace
