''' <summary>
''' Shows one image at rest and a second while pressed, and is sized to the rest image. A completed
''' tap is reported through Tap with the button itself as argument, so a Header can relay it by
''' name.
''' </summary>
Friend Class ImageButton
    Inherits Control

    Friend Event Tap(ByVal ImageButton As ImageButton)

    Friend Sub New(ByVal Name As String, ByVal ImageOff As Image, ByVal ImageOn As Image)
        With Me
            .strName = Name
            .iImageOff = ImageOff
            .iImageOn = ImageOn
            ' Sizing comes from ImageOff, so it must not be Nothing and the pressed image should
            ' match it.
            .Size = .iImageOff.Size
            ' A tap leaves the focus where it was, as on the handheld.
            .SetStyle(ControlStyles.Selectable, False)
        End With
    End Sub

    Private strName As String
    Friend ReadOnly Property Name() As String
        Get
            Return strName
        End Get
    End Property

    Private iImageOff As Image
    Private iImageOn As Image

    ''' <summary>
    ''' Draws the pressed image directly without invalidating, so it stays until mouse up or the
    ''' next paint restores the rest image.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        With CreateGraphics()
            .DrawImage(iImageOn, 0, 0)
            .Dispose()
        End With
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not Kernel.Disposing Then
            With CreateGraphics()
                .DrawImage(iImageOff, 0, 0)
                .Dispose()
            End With
        End If
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        RaiseEvent Tap(Me)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.DrawImage(iImageOff, 0, 0)
    End Sub

End Class
