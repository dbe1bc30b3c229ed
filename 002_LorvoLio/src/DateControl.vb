' Pairs a right-aligned caption label with a date picker in one 224-pixel row, placed at x 8 and
' the given top so a form can stack several fields. The picker's value is read and written through
' Date. While the calendar is open, the control holds focus, the soft input panel is hidden and
' the picker is white instead of SeaShell.
Imports Microsoft.WindowsCE.Forms
Imports LorvoLio.DateTimePickerControl

Friend Class DateControl
    Inherits Control

    ''' <summary>
    ''' The label spans x 0 to 70 and the picker x 74 to 224, so both fit the row width set below.
    ''' </summary>
    Friend Sub New(ByVal Caption As String, ByVal Top As Integer, ByVal Value As Date)
        With Label
            .TextAlign = ContentAlignment.TopRight
            .Location = New Point(0, 2)
            .Size = New Size(70, 16)
            .Text = Caption
        End With

        With DatePicker
            .Location = New Point(74, 0)
            .Size = New Size(150, 20)
            .BackColor = Color.SeaShell
            .Format = DateTimePickerFormat.[Short]
            .Value = Value
        End With
        With Me
            .Location = New Point(8, Top)
            .Size = New Size(224, 20)
            .BackColor = Graphics.BackgroundColor

            With .Controls
                .Add(Label)
                .Add(DatePicker)
            End With
        End With
    End Sub

    Friend Property [Date]() As Date
        Get
            Return DatePicker.Value
        End Get
        Set(ByVal Value As Date)
            DatePicker.Value = Value
        End Set
    End Property

    Private InputPanel As New InputPanel
    Private Label As New Label
    Private WithEvents DatePicker As New DateTimePickerControl.DateTimePicker

    Private Sub DatePicker_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles DatePicker.DropDown
        ' Taking focus pulls it off any other field, such as a StringBox text box, and the
        ' calendar needs no keyboard, so the input panel is hidden.
        Focus()

        With InputPanel
            If .Enabled Then .Enabled = False
        End With

        DatePicker.BackColor = Color.White
    End Sub

    Private Sub DatePicker_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles DatePicker.CloseUp
        DatePicker.BackColor = Color.SeaShell
    End Sub

End Class
