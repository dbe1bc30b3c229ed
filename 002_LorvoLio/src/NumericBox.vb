Imports Microsoft.WindowsCE.Forms


''' <summary>
''' Shows a caption and a DigitBox, and lets a Calculator passed in by the caller fill that box.
''' Tapping the box toggles the calculator, and each Display text is written into the box. While the
''' calculator is open the box turns white and the control holds focus, so losing focus closes the
''' calculator.
''' </summary>
Friend Class NumericBox
    Inherits Control

    Private InputPanel As New InputPanel
    Private WithEvents DigitBox As DigitBox
    Private WithEvents Calculator As Calculator
    Private Label As New Label
    Private blnActive As Boolean

    Friend Sub New(ByVal Caption As String, ByVal Top As Integer, ByVal Calculator As Calculator)

        DigitBox = New DigitBox(74, 150)

        With Label
            .TextAlign = ContentAlignment.TopRight
            .Location = New Point(0, 2)
            .Size = New Size(70, 16)
            .Text = Caption
        End With

        With Me
            .Location = New Point(8, Top)
            .Size = New Size(224, 20)
            ' Assigning the WithEvents field here connects the Handles clauses below; the right
            ' side is the constructor parameter.
            .Calculator = Calculator
            .BackColor = Graphics.BackgroundColor
            With .Controls
                .Add(Label)
                .Add(DigitBox)
            End With
        End With

    End Sub

    Friend Property Value() As String
        Get
            Return DigitBox.Value
        End Get
        Set(ByVal Value As String)
            DigitBox.Value = Value
        End Set
    End Property

    Private Sub DigitBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DigitBox.MouseDown
        With Calculator
            .Visible = Not .Visible
        End With
    End Sub

    Private Sub Calculator_Display(ByVal Value As String) Handles Calculator.Display
        DigitBox.Value = Value
    End Sub

    Private Sub Calculator_DropDown() Handles Calculator.DropDown
        ' Taking focus lets a later focus change reach OnLostFocus, which hides the calculator;
        ' the soft input panel is turned off so that only the calculator takes input.
        Focus()
        DigitBox.BackColor = Color.White
        With InputPanel
            If .Enabled Then .Enabled = False
        End With
    End Sub

    Private Sub Calculator_CloseUp() Handles Calculator.CloseUp
        DigitBox.BackColor = Color.SeaShell
    End Sub

    Private Sub SetState(ByVal Value As Boolean)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        Calculator.Visible = False
    End Sub

End Class
