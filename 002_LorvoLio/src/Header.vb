''' <summary>
''' Draws a 240-by-60 title area: a 35-pixel band holding an optional image at (6, 5) and any image
''' buttons, and below it a caption strip. The strip is redrawn on every paint and whenever Caption
''' is set. Buttons added through AddButton sit at y 5, and their Tap events are relayed as the
''' header's own Tap carrying the button name, which GetButton can later look up.
''' </summary>
Friend Class Header
    Inherits Control

    Friend Event Tap(ByVal Name As String)

    Friend Sub New(Optional ByVal Caption As String = Nothing)
        strCaption = Caption
        Size = New Size(240, 60)
    End Sub

    Private strCaption As String
    Friend WriteOnly Property Caption() As String
        Set(ByVal Value As String)
            strCaption = Value
            Redraw()
        End Set
    End Property

    Private iImage As Image
    Friend WriteOnly Property Image() As Image
        Set(ByVal Value As Image)
            iImage = Value
            Invalidate()
        End Set
    End Property

    Friend Sub AddButton(ByVal ImageButton As ImageButton, ByVal Left As Integer)
        ImageButton.Location = New Point(Left, 5)

        AddHandler ImageButton.Tap, _
                AddressOf OnTap

        Controls.Add(ImageButton)
    End Sub

    ''' <summary>
    ''' Each child is cast to ImageButton, so this relies on AddButton being the only way children
    ''' arrive; with no match the function returns Nothing.
    ''' </summary>
    Friend Function GetButton(ByVal Name As String) As ImageButton
        Dim Button As ImageButton
        For Each Button In Controls
            If Button.Name = Name Then
                Return Button
            End If
        Next
    End Function

    Private Sub OnTap(ByVal ImageButton As ImageButton)
        RaiseEvent Tap(ImageButton.Name)
    End Sub

    ''' <summary>
    ''' Paints straight onto the control, so a new caption shows without waiting for a paint
    ''' message.
    ''' </summary>
    Private Sub Redraw()
        With CreateGraphics()
            .FillRectangle(Graphics.NotActiveBrush, 0, 38, 240, 21)
            .DrawString(strCaption, Graphics.CaptionFont, Graphics.CaptionBrush, 6, 41)
            .Dispose()
        End With
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        With e.Graphics
            .DrawLine(Graphics.HighLightPen, 0, 0, 240, 0)
            .DrawLine(Graphics.ShadowPen, 0, 36, 240, 36)

            .FillRectangle(Graphics.ActiveBrush, 0, 1, 240, 35)

            .DrawLine(Graphics.HighLightPen, 0, 37, 240, 37)
            .DrawLine(Graphics.ShadowPen, 0, 59, 240, 59)

            If Not iImage Is Nothing Then .DrawImage(iImage, 6, 5)
        End With

        Redraw()
    End Sub

End Class
