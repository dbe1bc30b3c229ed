''' <summary>
''' Draws a value as right-aligned text in a bordered box 20 pixels high, repainting on Paint and at
''' once whenever Value is set.
''' </summary>
Friend Class DigitBox
    Inherits Control

    Private strValue As String = "0"

    Friend Sub New(ByVal Left As Integer, ByVal Width As Integer)
        With Me
            .Location = New Point(Left, 0)
            .Size = New Size(Width, 20)
            .BackColor = Color.SeaShell
            ' A tap leaves the focus where it was, as on the handheld.
            .SetStyle(ControlStyles.Selectable, False)
        End With
    End Sub

    Friend Property Value() As String
        Get
            Return Me.strValue
        End Get
        Set(ByVal Value As String)
            Me.strValue = Value
            Redraw()
        End Set
    End Property

    Private Sub Redraw()

        ' Draws on a fresh Graphics that is disposed at the end, so a new value shows without
        ' waiting for a paint message.
        With CreateGraphics()
            .Clear(BackColor)
            .DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, 19)
            ' The text's left edge is the width minus the measured text width minus 4, which keeps
            ' a 4-pixel right margin.
            .DrawString(strValue, Graphics.CaptionFont, Graphics.CaptionBrush, _
                Me.Width - CInt(.MeasureString(Me.strValue, Graphics.CaptionFont).Width) - 4, 3)
            .Dispose()
        End With

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Redraw()
    End Sub


End Class
