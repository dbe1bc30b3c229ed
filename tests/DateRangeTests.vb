Imports LorvoLio

Public Class DateRangeTests
    ''' <summary>
    ''' Chooses the named range Key, once its drop-down is seen as high as the date fields.
    ''' </summary>
    Private Shared Sub Pick(ByVal Editor As Form, ByVal Key As String)
        ' The drop-down must be as high as the date fields, and an item is chosen by its text from
        ' the Strings resource.
        Dim Ranges As ComboBox = Editor.Controls.OfType(Of ComboControl)().First().Controls.OfType(Of ComboBox)().First()
        Assert.Equal(Editor.Controls.OfType(Of DateControl)().First().Height, Ranges.Parent.Height)
        Ranges.SelectedItem = Kernel.Strings.Text(Key)
    End Sub

    Private Shared Function Range(ByVal Editor As Form) As Date()
        ' The dates of the editor's date fields in control order, From then To.
        Return Editor.Controls.OfType(Of DateControl)().Select(Function(C) C.Date).ToArray()
    End Function

    <Fact>
    Public Sub ANamedRangeFillsFromAndToWhichFilterTheRecordsInclusively()
        Using Main As MainForm = Open(Sample())
            OnNextWindow(Sub(Editor)
                             ' Yesterday sets both bounds to yesterday; Milk, from yesterday,
                             ' counts while today's Bread does not, so the bounds are inclusive
                             ' and Food shows 1|2.
                             Pick(Editor, "Yesterday")
                             Assert.Equal({Today.AddDays(-1), Today.AddDays(-1)}, Range(Editor))
                             Tap(Editor, "OK")
                         End Sub)
            Tap(Main, "Calendar")
            Assert.Equal({"Food|1|2", "Rent|0|0"}, Rows(Main.List))
            Assert.Equal(Day(-1) & " - " & Day(-1), Field(Main.Controls.OfType(Of StatusBar)().First(), "strCaption"))
        End Using
    End Sub

    <Fact>
    Public Sub EachNamedRangeHasItsBounds()
        ' Steps back from today to the culture's first day of the week; if today is that day, Week
        ' stays today.
        Dim Week As Date = Today
        Do Until Week.DayOfWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            Week = Week.AddDays(-1)
        Loop
        Dim Month As New Date(Today.Year, Today.Month, 1)
        Dim Year As New Date(Today.Year, 1, 1)

        ' The editor is built without being shown, so Pick sets each range straight away.
        Using Editor As New DateRangeEditor
            For Each Expected In {
                ("Today", Today, Today),
                ("CurrentWeek", Week, Today),
                ("LastWeek", Week.AddDays(-7), Week.AddDays(-1)),
                ("CurrentMonth", Month, Today),
                ("LastMonth", Month.AddMonths(-1), Month.AddDays(-1)),
                ("CurrentYear", Year, Today),
                ("LastYear", Year.AddYears(-1), Year.AddDays(-1))}
                Pick(Editor, Expected.Item1)
                Assert.Equal({Expected.Item2, Expected.Item3}, Range(Editor))
            Next
        End Using
    End Sub
End Class
