' Stand-in for Mooseworks.MwLabel, a label from outside that draws a border with a shadow.
' MaxLimit and MinLimit are only kept.
Namespace Mooseworks
    Public Class MwLabel
        Inherits Label

        Public Property BorderColor As Color = Color.Black
        Public Property BorderShadowColor As Color = Color.Gray
        Public Property BorderSize As Integer = 1
        Public Property MaxLimit As Integer
        Public Property MinLimit As Integer

        ''' <summary>The shadow lies one pixel right of and below the border.</summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If BorderSize > 0 Then
                Using shadow As New Pen(BorderShadowColor, BorderSize), border As New Pen(BorderColor, BorderSize)
                    e.Graphics.DrawRectangle(shadow, 1, 1, Width - 2, Height - 2)
                    e.Graphics.DrawRectangle(border, 0, 0, Width - 2, Height - 2)
                End Using
            End If
        End Sub
    End Class
End Namespace
