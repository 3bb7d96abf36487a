' Stand-in for the suite's header panel cntHaedPanel86: report title, system name and version,
' store, terminal and staff, and the printer name.

Namespace cntHaedPanel86

    Public Class cntHaedPanel86
        Inherits UserControl

        ''' <summary>0 title, 1 system name, 2 version, 3/4 store, 5/6 terminal, 7/8 staff, 9/10 spare, 11 printer.</summary>
        Public mcntHP_NAME(11) As String

        Private ReadOnly mlbl(11) As Label

        Public Sub New()
            Me.Height = 72
            Me.Width = 1024
            Me.BackColor = Color.LightSteelBlue
            For intI As Integer = 0 To 11
                mlbl(intI) = New Label With {.Name = "lblHP" & intI, .AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
                Controls.Add(mlbl(intI))
            Next
            With mlbl(0)
                .Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            mlbl(11).TextAlign = ContentAlignment.MiddleCenter
            mcntHP_Init()
            subLayout()
        End Sub

        Public Sub mcntHP_Init()
            For intI As Integer = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 11
                mlbl(intI).Text = If(mcntHP_NAME(intI), "")
            Next
            mlbl(11).Visible = mlbl(11).Text.Trim <> ""
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            subLayout()
        End Sub

        ''' <summary>Left: system, version, spares; middle: title over printer; right: store, terminal, staff.</summary>
        Private Sub subLayout()
            If mlbl(11) Is Nothing Then Exit Sub
            Dim intW As Integer = Math.Max(ClientSize.Width, 500)
            mlbl(1).SetBounds(8, 4, 180, 20)
            mlbl(2).SetBounds(8, 26, 180, 20)
            mlbl(9).SetBounds(8, 48, 90, 20)
            mlbl(10).SetBounds(100, 48, 90, 20)
            mlbl(0).SetBounds(200, 4, intW - 440, 40)
            mlbl(11).SetBounds(200, 48, intW - 440, 20)
            For intI As Integer = 0 To 2
                mlbl(3 + intI * 2).SetBounds(intW - 230, 4 + intI * 22, 90, 20)
                mlbl(4 + intI * 2).SetBounds(intW - 138, 4 + intI * 22, 130, 20)
            Next
        End Sub

    End Class

End Namespace
