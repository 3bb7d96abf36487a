' Stand-in for the suite's text box control NnsTextBox: a TextBox whose typed input is limited to
' a number of bytes in Shift_JIS (a full-width character counts two).

Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox

        Private Shared ReadOnly mShift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        ''' <summary>Most bytes the user may type; 0 means no limit. Text set by code is not cut.</summary>
        Public Property MaxByte As Integer

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If MaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim strRest As String = Text.Remove(SelectionStart, SelectionLength)
                If mShift_JIS.GetByteCount(strRest & e.KeyChar) > MaxByte Then e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
