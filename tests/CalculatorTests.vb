Imports LorvoLio

Public Class CalculatorTests
    ''' <summary>
    ''' Keys are separated by single spaces, each naming an ImageButton of the keypad; a name with
    ''' no button makes First throw.
    ''' </summary>
    Private Shared Sub Press(ByVal Calculator As Calculator, ByVal Keys As String)
        For Each Key As String In Keys.Split(" "c)
            Click(Calculator.Controls.OfType(Of ImageButton)().First(Function(B) B.Name = Key))
        Next
    End Sub

    <Fact>
    Public Sub TheAmountBoxOpensTheKeypadWhichStaysOpenWhileKeysAreTapped()
        Using Main As MainForm = Open(Sample())
            ' Row 1 is Rent, a category, so New opens the record editor.
            Activate(Main.List, 1)
            OnNextWindow(Sub(Editor)
                             Dim Calculator As Calculator = Editor.Controls.OfType(Of Calculator)().First()
                             Dim Box As DigitBox = Editor.Controls.OfType(Of NumericBox)().First().Controls.OfType(Of DigitBox)().First()
                             Click(Box)
                             Assert.True(Calculator.Visible)
                             Press(Calculator, "7 1")
                             Assert.Equal("71", Box.Value)
                             Press(Calculator, "+ 2 =")
                             Assert.Equal("73", Box.Value)
                             Assert.True(Calculator.Visible)
                             ' Only this tap on the box closes the keypad here; the keys above
                             ' leave it open.
                             Click(Box)
                             Assert.False(Calculator.Visible)
                             Tap(Editor, "OK")
                         End Sub)
            Tap(Main, "New")
            ' The new record gets today's date, an empty caption and the typed 73.
            Assert.Equal({Day(0) & "||73"}, Rows(Main.List))
        End Using
    End Sub

    ''' <summary>
    ''' What the amount box shows after Keys, on the keypad of a new record or of the record Xml.
    ''' </summary>
    Private Shared Function Shown(ByVal Keys As String, Optional ByVal Xml As String = "<C c='Rent'/>") As String
        Dim Document As New XmlDocument
        Document.LoadXml(Xml)
        ' The default Xml is a category, giving the editor of a new record; an R element gives an
        ' existing record whose amount the keypad starts from.
        Using Editor As New RecordEditor(Document.DocumentElement)
            Press(Editor.Controls.OfType(Of Calculator)().First(), Keys)
            Return Editor.Controls.OfType(Of NumericBox)().First().Value
        End Using
    End Function

    <Fact>
    Public Sub StepsRunLeftToRightAndRoundToCents()
        ' There is no precedence, so 2 + 3 * 4 gives (2 + 3) * 4 = 20; 10 / 3 rounds to 3.33; and
        ' the record's -3 plus 2 gives -1.
        Assert.Equal("20", Shown("2 + 3 * 4 ="))
        Assert.Equal("3.33", Shown("1 0 / 3 ="))
        Assert.Equal("1", Shown("5 * 0 + 1 ="))
        Assert.Equal("-1", Shown("+ 2 =", "<R d='" & Day(0) & "' a='-3'/>"))
    End Sub

    <Fact>
    Public Sub PercentTakesAShareOfTheTotalForThePendingStep()
        ' Percent takes 15% of 200, which is 30: added this gives 230 and subtracted 170; with *
        ' the result is 30, and with / it is 200 / 0.15 = 1333.33.
        Assert.Equal("230", Shown("2 0 0 + 1 5 %"))
        Assert.Equal("170", Shown("2 0 0 - 1 5 %"))
        Assert.Equal("30", Shown("2 0 0 * 1 5 %"))
        Assert.Equal("1333.33", Shown("2 0 0 / 1 5 %"))
    End Sub

    <Fact>
    Public Sub EntryKeysBuildAndEditTheNumberBeingTyped()
        ' Inverse gives 1/3 rounded to 0.33, and a second point is ignored; Back drops the last
        ' digit and shows 0 when none is left; C clears the pending step too; a fourteenth digit
        ' is not taken.
        Assert.Equal("0.33", Shown("3 Inverse"))
        Assert.Equal("1.5", Shown("1 . 5 ."))
        Assert.Equal("1", Shown("1 2 Back"))
        Assert.Equal("0", Shown("7 Back"))
        Assert.Equal("0", Shown("4 + 5 C"))
        Assert.Equal("1234567890123", Shown("1 2 3 4 5 6 7 8 9 0 1 2 3 4"))
    End Sub
End Class
