''' <summary>
''' Runs a pop-up four-function calculator made of twenty image buttons, and every tap goes through
''' OnTap to digit entry, an operator, percent, inverse, clear or backspace. Digits build the text
''' entry strTemp. An operator or equals folds that entry into the running decimal total using the
''' pending operation in Method, then stores the new operation, so chains work left to right with no
''' precedence. Each change of the shown text goes out through Display, and showing or hiding the
''' control raises DropDown or CloseUp.
''' </summary>
Friend Class Calculator
    Inherits Control

    Friend Event CloseUp()
    Friend Event DropDown()
    Friend Event Display(ByVal Value As String)

    Private Enum Operations
        None = 0
        Add = 1
        Substract = 2
        Multiply = 3
        Divide = 4
    End Enum

    ''' <summary>
    ''' Pending operation that the next operator, equals or percent applies to the total; None means
    ''' the next entry replaces the total.
    ''' </summary>
    Private Method As Operations = Operations.None

    Private Const strZero As String = "0"
    ''' <summary>
    ''' Decimal separator of the current culture, used for the dot key so that Decimal.Parse, which
    ''' reads with the same culture, accepts the entry.
    ''' </summary>
    Private strSeparator As String = _
        System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

    ''' <summary>
    ''' Text of the entry being typed; it is reset to "0" after each step, so the next digit
    ''' replaces it.
    ''' </summary>
    Private strTemp As String = strZero
    ' True once strTemp holds a typed or given entry, and False again after each step.
    Private blnEntry As Boolean
    ''' <summary>
    ''' Running total, rounded to two decimals after each evaluation or percent.
    ''' </summary>
    Private decResult As Decimal

    Friend Sub New(ByVal Location As Point)

        ' Buttons sit on a 5 by 4 grid in 26-pixel steps from (6, 6), inside the 140 by 114
        ' control.
        With New Resource("calc")
            Attach(New ImageButton("7", .Item("Seven Off"), .Item("Seven On")), New Point(6, 6))
            Attach(New ImageButton("8", .Item("Eight Off"), .Item("Eight On")), New Point(32, 6))
            Attach(New ImageButton("9", .Item("Nine Off"), .Item("Nine On")), New Point(58, 6))
            Attach(New ImageButton("/", .Item("Divide Off"), .Item("Divide On")), New Point(84, 6))
            Attach(New ImageButton("Back", .Item("Back Off"), .Item("Back On")), New Point(110, 6))

            Attach(New ImageButton("4", .Item("Four Off"), .Item("Four On")), New Point(6, 32))
            Attach(New ImageButton("5", .Item("Five Off"), .Item("Five On")), New Point(32, 32))
            Attach(New ImageButton("6", .Item("Six Off"), .Item("Six On")), New Point(58, 32))
            Attach(New ImageButton("*", .Item("Multiply Off"), .Item("Multiply On")), New Point(84, 32))
            Attach(New ImageButton("C", .Item("Reset Off"), .Item("Reset On")), New Point(110, 32))

            Attach(New ImageButton("1", .Item("One Off"), .Item("One On")), New Point(6, 58))
            Attach(New ImageButton("2", .Item("Two Off"), .Item("Two On")), New Point(32, 58))
            Attach(New ImageButton("3", .Item("Three Off"), .Item("Three On")), New Point(58, 58))
            Attach(New ImageButton("-", .Item("Substract Off"), .Item("Substract On")), New Point(84, 58))
            Attach(New ImageButton("%", .Item("Percent Off"), .Item("Percent On")), New Point(110, 58))

            Attach(New ImageButton("0", .Item("Zero Off"), .Item("Zero On")), New Point(6, 84))
            Attach(New ImageButton(".", .Item("Dot Off"), .Item("Dot On")), New Point(32, 84))
            Attach(New ImageButton("=", .Item("Equal Off"), .Item("Equal On")), New Point(58, 84))
            Attach(New ImageButton("+", .Item("Add Off"), .Item("Add On")), New Point(84, 84))
            Attach(New ImageButton("Inverse", .Item("Inverse Off"), .Item("Inverse On")), New Point(110, 84))
        End With

        With Me
            .Location = Location
            .Size = New Size(140, 114)
            .BackColor = Graphics.BackgroundColor
            .BringToFront()
            ' This is set through Me, so it goes through the shadowing Visible below and raises
            ' CloseUp, which no handler can receive yet.
            .Visible = False
        End With

    End Sub

    ''' <summary>
    ''' Hands in an entry from outside and marks it as entered, so the next operator or equals uses
    ''' it instead of skipping the step.
    ''' </summary>
    Friend WriteOnly Property Value() As String
        Set(ByVal Value As String)
            strTemp = Value
            blnEntry = True
        End Set
    End Property

    ''' <summary>
    ''' Raises DropDown on every set to True and CloseUp on every set to False, even when the value
    ''' does not change; because Shadows hides rather than overrides, only calls through a
    ''' Calculator reference reach it.
    ''' </summary>
    Friend Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
            If Value Then
                RaiseEvent DropDown()
            Else
                RaiseEvent CloseUp()
            End If
        End Set
    End Property

    Private Sub Attach(ByVal ImageButton As ImageButton, ByVal Location As Point)
        AddHandler ImageButton.Tap, AddressOf OnTap
        ImageButton.Location = Location
        Controls.Add(ImageButton)
    End Sub

    Private Sub OnTap(ByVal ImageButton As ImageButton)

        ' Names not listed here do nothing.
        Select Case ImageButton.Name
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."
                BuildTemp(ImageButton.Name)
            Case "+"
                ' Each operator first settles the pending operation with the current entry, then
                ' records itself: 2 + 3 * 4 = shows 5 at the star and 20 at equals.
                Evaluate()
                Method = Operations.Add
            Case "-"
                Evaluate()
                Method = Operations.Substract
            Case "*"
                Evaluate()
                Method = Operations.Multiply
            Case "/"
                Evaluate()
                Method = Operations.Divide
            Case "="
                Evaluate()
                Method = Operations.None
            Case "%"
                Percent()
                Method = Operations.None
            Case "Inverse"
                Inverse()
            Case "C"
                Reset()
            Case "Back"
                CutTemp()
        End Select

    End Sub

    Private Sub BuildTemp(ByVal Value As String)

        ' Entries are capped at 13 characters; once that is reached, a tap only redisplays the
        ' text.
        If Len(strTemp) < 13 Then

            blnEntry = True
            Select Case Value
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    ' A lone zero is replaced rather than extended, so 0 then 5 gives "5", and 5
                    ' then 3 gives "53".
                    If strTemp = strZero Then
                        strTemp = Value
                    Else
                        strTemp &= Value
                    End If

                Case "."
                    ' A second separator is ignored.
                    If InStr(strTemp, strSeparator) = 0 Then strTemp &= strSeparator

            End Select

        End If

        RaiseEvent Display(strTemp)

    End Sub

    Private Sub CutTemp()

        ' Removing the last character of a one-character entry leaves an empty string, which
        ' equals Nothing in a VB comparison, so the entry falls back to "0".
        strTemp = strTemp.Remove(strTemp.Length - 1, 1)
        If strTemp = Nothing Then strTemp = strZero
        RaiseEvent Display(strTemp)

    End Sub

    Private Sub Inverse()

        ' A zero entry is left as it is and nothing is displayed; otherwise 4 becomes 0.25 and 3
        ' becomes 0.33, rounded to two decimals.
        Dim dec As Decimal = Decimal.Parse(strTemp)
        If dec = 0D Then Exit Sub
        strTemp = Decimal.Round(1D / dec, 2).ToString
        RaiseEvent Display(strTemp)

    End Sub

    Private Sub Reset()

        decResult = 0D
        strTemp = strZero
        Method = Operations.None
        RaiseEvent Display(strTemp)

    End Sub

    Private Sub Evaluate()

        Dim dec As Decimal = Decimal.Parse(strTemp)
        ' With no entry since the last step the total is left as it is, so pressing operators
        ' in a row changes only the pending operation. Dividing by an entry of zero fails into
        ' the message below.
        If Not blnEntry Then Exit Sub

        Try
            Select Case Method
                ' With None the entry becomes the total, which is how the first number of a chain
                ' is taken in.
                Case Operations.None
                    decResult = dec
                Case Operations.Add
                    decResult = decResult + dec
                Case Operations.Substract
                    decResult = decResult - dec
                Case Operations.Multiply
                    decResult = decResult * dec
                Case Operations.Divide
                    decResult = decResult / dec
            End Select

            strTemp = strZero
            blnEntry = False
            ' Decimal.Round rounds halves to the even digit, so 0.125 becomes 0.12.
            decResult = Decimal.Round(decResult, 2)
            RaiseEvent Display(decResult.ToString)

        Catch ex As Exception
            ' Overflow and division by zero land here; the total and the pending operation keep
            ' their earlier values, and the entry is cleared.
            MessageBox.Show(Kernel.Strings.Text("Overflow"), Kernel.Strings.Text("Exception"), _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            strTemp = strZero
            blnEntry = False
        End Try

    End Sub

    Private Sub Percent()

        Dim dec As Decimal = Decimal.Parse(strTemp)
        If dec = 0D Then Exit Sub
        ' This is a percent of the running total. With 200, a pending + and an entry of 10,
        ' decPercent is 20 and the total becomes 220; with - it becomes 180, with * it becomes 20,
        ' and with / it becomes 200 * 100 / 10 = 2000.
        Dim decPercent As Decimal = decResult * dec / 100D

        ' With no pending operation the total is unchanged, but the entry is still cleared.
        Select Case Method
            Case Operations.Add
                decResult = decResult + decPercent
            Case Operations.Substract
                decResult = decResult - decPercent
            Case Operations.Multiply
                decResult = decPercent
            Case Operations.Divide
                decResult = decResult * 100D / dec
        End Select

        strTemp = strZero
        blnEntry = False
        decResult = Decimal.Round(decResult, 2)
        RaiseEvent Display(decResult.ToString)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The border is one pixel inside the 140 by 114 size, so its right and bottom edges are
        ' drawn.
        e.Graphics.DrawRectangle(Pens.Black, 0, 0, 139, 113)
    End Sub

End Class
