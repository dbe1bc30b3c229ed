' Lays out a caption label and a 50-character text box in the same 224-pixel row as DateControl,
' and exposes the trimmed text through Text. Focusing the box turns it white and shows the soft
' input panel. Losing focus restores SeaShell but leaves the panel up until something such as an
' opened DateControl calendar hides it.
Imports Microsoft.WindowsCE.Forms

Friend Class StringBox
    Inherits Control

    ''' <summary>
    ''' The label spans x 0 to 70 and the text box x 74 to 224, matching DateControl so the fields
    ''' line up when stacked.
    ''' </summary>
    Friend Sub New(ByVal Caption As String, ByVal Top As Integer)
        With Label
            .TextAlign = ContentAlignment.TopRight
            .Location = New Point(0, 2)
            .Size = New Size(70, 16)
            .Text = Caption
        End With

        With Textbox
            .MaxLength = 50
            .Location = New Point(74, 0)
            .Size = New Size(150, 20)
            .BackColor = Color.SeaShell
        End With

        With Me
            .Location = New Point(8, Top)
            .Size = New Size(224, 20)
            .BackColor = Graphics.BackgroundColor

            With .Controls
                .Add(Label)
                .Add(Textbox)
            End With

        End With
    End Sub

    Public Overrides Property Text() As String
        Get
            ' Only reads are trimmed: setting " a " stores it unchanged, and reading it back gives
            ' "a".
            Return Textbox.Text.Trim
        End Get
        Set(ByVal Value As String)
            Textbox.Text = Value
        End Set
    End Property

    Private InputPanel As New InputPanel
    Private WithEvents Textbox As New TextBox
    Private Label As New Label

    Private Sub Textbox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Textbox.GotFocus
        With Textbox
            .BackColor = Color.White
        End With

        With InputPanel
            If Not .Enabled Then .Enabled = True
        End With
    End Sub

    Private Sub Textbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Textbox.LostFocus

        With Textbox
            .BackColor = Color.SeaShell
        End With

    End Sub

End Class
