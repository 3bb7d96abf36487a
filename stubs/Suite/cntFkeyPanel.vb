' Stand-in for the suite's function-key panel cntFkeyPanel: a message line, a progress bar and two
' rows of twelve key buttons (F1..F12, then Shift+F1..F12 as keys 13..24). Also used alone as a
' progress bar, so nothing here needs a parent screen.

Namespace cntFkeyPanel

    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>Per key 1..24 (0 unused): enabled, upper caption, lower caption, back and fore colour.</summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        ''' <summary>The message shown by cntsubFP_Disp(5).</summary>
        Public mcntFPstrMsg As String = ""
        ''' <summary>0 = maximum, 1 = value; shown by cntsubFP_Disp(6).</summary>
        Public mcntFPintPbar(1) As Integer

        ''' <summary>An enabled key button was clicked; intKey is 1..24.</summary>
        Public Event FkeyClick(ByVal intKey As Integer)

        Private ReadOnly mbtnKey(24) As Button
        Private ReadOnly mlblMsg As New Label
        Private ReadOnly mpbr As New ProgressBar

        Private Const C_MsgHeight As Integer = 24
        Private Const C_KeyHeight As Integer = 38

        Public Sub New()
            Me.Height = C_MsgHeight + C_KeyHeight * 2 + 8
            Me.Width = 1024
            mlblMsg.Name = "lblMsg"
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.BackColor = Color.White
            mlblMsg.ForeColor = Color.Red
            mpbr.Name = "pbrBar"
            Controls.Add(mlblMsg)
            Controls.Add(mpbr)
            For intI As Integer = 1 To 24
                mbtnKey(intI) = New Button With {.Name = "btnF" & intI, .Tag = intI, .TabStop = False, .Enabled = False}
                AddHandler mbtnKey(intI).Click, AddressOf subKey_Click
                Controls.Add(mbtnKey(intI))
            Next
            mcntFP_Init()
            subLayout()
        End Sub

        ''' <summary>Clears all keys, the message and the progress bar values.</summary>
        Public Sub mcntFP_Init()
            For intI As Integer = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = Color.Empty
                mcntFPcolFColor(intI) = Color.Empty
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>1: redraw the key buttons; 5: show the message; 6: show the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For intI As Integer = 1 To 24
                        Dim strL As String = If(mcntFPstrL_NAME(intI), "").Trim
                        If intI > 12 AndAlso strL <> "" Then strL = "Shift+" & strL
                        With mbtnKey(intI)
                            .Text = strL & vbNewLine & If(mcntFPstrB_NAME(intI), "").Trim
                            .BackColor = If(mcntFPcolBColor(intI).IsEmpty, SystemColors.Control, mcntFPcolBColor(intI))
                            .ForeColor = If(mcntFPcolFColor(intI).IsEmpty, SystemColors.ControlText, mcntFPcolFColor(intI))
                            .Enabled = mcntFPintF_FUNC(intI)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = If(mcntFPstrMsg, "")
                    mlblMsg.Refresh()
                Case 6
                    Dim intMax As Integer = Math.Max(mcntFPintPbar(0), 0)
                    Dim intVal As Integer = Math.Min(Math.Max(mcntFPintPbar(1), 0), intMax)
                    mpbr.Minimum = 0
                    If intVal < mpbr.Value Then mpbr.Value = intVal
                    mpbr.Maximum = Math.Max(intMax, 1)
                    mpbr.Value = intVal
                    mpbr.Refresh()
            End Select
        End Sub

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intKey As Integer = CInt(CType(sender, Button).Tag)
            If mcntFPintF_FUNC(intKey) Then RaiseEvent FkeyClick(intKey)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            subLayout()
        End Sub

        ''' <summary>Message and bar on the top line, then the two key rows split in groups of four.</summary>
        Private Sub subLayout()
            If mbtnKey(1) Is Nothing Then Exit Sub
            Dim intW As Integer = Math.Max(ClientSize.Width, 200)
            Dim intBar As Integer = intW \ 4
            mlblMsg.SetBounds(4, 2, intW - intBar - 12, C_MsgHeight - 4)
            mpbr.SetBounds(intW - intBar - 4, 2, intBar, C_MsgHeight - 4)
            Dim intGap As Integer = 8
            Dim intKeyW As Integer = (intW - 8 - intGap * 2) \ 12
            For intI As Integer = 1 To 24
                Dim intCol As Integer = (intI - 1) Mod 12
                Dim intRow As Integer = (intI - 1) \ 12
                mbtnKey(intI).SetBounds(4 + intCol * intKeyW + (intCol \ 4) * intGap,
                                        C_MsgHeight + 2 + intRow * C_KeyHeight, intKeyW - 2, C_KeyHeight - 2)
            Next
        End Sub

    End Class

End Namespace
