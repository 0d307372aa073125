''' <summary>枠線を BorderColor で描き、左上に Title を表示するパネル</summary>
Public Class CyberPanel
    Inherits Panel

    Private _borderColor As Color = Color.FromArgb(0, 180, 220)
    Private _title As String = ""

    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(value As Color)
            _borderColor = value
            ' Repaints so the new colour shows.
            Invalidate()
        End Set
    End Property

    Public Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Using pen As New Pen(_borderColor, 2)
            ' Spans 1 to Width - 1, putting the 2-pixel stroke on the panel's outer edge.
            e.Graphics.DrawRectangle(pen, 1, 1, Width - 2, Height - 2)
        End Using
        ' A null or empty title draws no text; the border still shows.
        If Not String.IsNullOrEmpty(_title) Then
            Using br As New SolidBrush(_borderColor)
                ' Drawn in the panel's Font and border colour, 8 px right and 4 px down.
                e.Graphics.DrawString(_title, Font, br, 8, 4)
            End Using
        End If
    End Sub
End Class
