''' <summary>枠線のグローを GlowColor で描くボタン</summary>
Public Class CyberButton
    Inherits Button

    Private _glowColor As Color = Color.FromArgb(0, 238, 255)

    Public Property GlowColor As Color
        Get
            Return _glowColor
        End Get
        Set(value As Color)
            _glowColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Base painting runs first, so the border lands over the button face.
        MyBase.OnPaint(e)
        ' 外側を濃く、内側を薄く重ねてグローにする
        For i = 0 To 2
            ' Alpha falls 255, 175, 95 as i runs 0 to 2.
            Using pen As New Pen(Color.FromArgb(255 - i * 80, _glowColor))
                ' Insets i per side; the -1 keeps right and bottom edges inside.
                e.Graphics.DrawRectangle(pen, i, i, Width - 1 - i * 2, Height - 1 - i * 2)
            End Using
        Next
    End Sub
End Class
