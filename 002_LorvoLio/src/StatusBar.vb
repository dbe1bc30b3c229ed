''' <summary>
''' Draws a 240-by-23 bar at the given top, filled with the brush passed in and showing Caption in
''' the caption font. Setting Caption repaints the fill and text at once, and each paint also draws
''' the highlight and shadow border lines.
''' </summary>
Friend Class StatusBar
    Inherits Control

    Friend Sub New(ByVal Brush As Brush, ByVal Top As Integer)
        Me.iBrush = Brush
        Me.Location = New Point(0, Top)
        Me.Size = New Size(240, 23)
    End Sub

    Private strCaption As String
    Friend WriteOnly Property Caption() As String
        Set(ByVal Value As String)
            strCaption = Value
            Redraw()
        End Set
    End Property

    Private iBrush As Brush

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        With e.Graphics
            .DrawLine(Graphics.HighLightPen, 0, 0, 240, 0)
            .DrawLine(Graphics.ShadowPen, 0, 22, 240, 22)
        End With

        Redraw()
    End Sub

    Private Sub Redraw()
        With CreateGraphics()
            .FillRectangle(iBrush, 0, 1, 240, 21)
            .DrawString(strCaption, Graphics.CaptionFont, Graphics.CaptionBrush, 6, 4)
            .Dispose()
        End With
    End Sub

End Class
