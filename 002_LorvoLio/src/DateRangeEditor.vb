''' <summary>
''' Dialog for picking the date window that Constraint applies, either by editing From and To
''' directly or by choosing a named range that fills both. From starts at Constraint.StartDate,
''' while To starts at today. The Editor's OK button reaches OnOK, which copies the two dates into
''' Constraint; Cancel leaves the window unchanged.
''' </summary>
Friend Class DateRangeEditor
  Inherits Editor

  Private StartDate As New DateControl(Kernel.Strings.Text("From") & ":", 68, _
    Constraint.StartDate)
  Private EndDate As New DateControl(Kernel.Strings.Text("To") & ":", 96, Today)
  Private WithEvents NamedRanges As New ComboControl(Kernel.Strings.Text("Named") & _
    ":", 124)

  Friend Sub New()
    MyBase.New(False, New Resource("main").Item("Calendar Off"))

    With NamedRanges
      .AddItem(Kernel.Strings.Text("Today"))
      .AddItem(Kernel.Strings.Text("Yesterday"))
      .AddItem(Kernel.Strings.Text("CurrentWeek"))
      .AddItem(Kernel.Strings.Text("LastWeek"))
      .AddItem(Kernel.Strings.Text("CurrentMonth"))
      .AddItem(Kernel.Strings.Text("LastMonth"))
      .AddItem(Kernel.Strings.Text("CurrentYear"))
      .AddItem(Kernel.Strings.Text("LastYear"))
    End With

    With Me
      .HeaderCaption = Kernel.Strings.Text("SelectDateRange")
      With .Controls
        .Add(StartDate)
        .Add(EndDate)
        .Add(NamedRanges)
      End With
    End With
  End Sub

  Protected Overrides Function OnOK() As Boolean
    Constraint.StartDate = StartDate.Date
    Constraint.EndDate = EndDate.Date
    Return True
  End Function

  ''' <summary>
  ''' Fills From and To with the range whose caption was chosen. A week begins on the current
  ''' culture's first day of the week.
  ''' </summary>
  Private Sub NamedRanges_Selected(ByVal Value As String) Handles NamedRanges.Selected
    ' Counts the days back to the culture's week start. For example, Wednesday (3) with Monday (1)
    ' as the first day gives (7+3-1) Mod 7 = 2, so datWeek is Monday. The added 7 keeps the
    ' dividend non-negative: Sunday (0) with Monday first gives 6.
    Dim datWeek As Date = Today.AddDays(-((7 + Today.DayOfWeek - _
      Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) Mod 7))

    ' Cases match against the localized captions, so they must use the same Strings keys as the
    ' items added in New.
    Select Case Value
      Case Kernel.Strings.Text("Today")
        StartDate.Date = Today
        EndDate.Date = Today
      Case Kernel.Strings.Text("Yesterday")
        StartDate.Date = Today.AddDays(-1)
        EndDate.Date = Today.AddDays(-1)
      Case Kernel.Strings.Text("CurrentWeek")
        StartDate.Date = datWeek
        EndDate.Date = Today
      Case Kernel.Strings.Text("LastWeek")
        ' Last week runs from the previous week start through the day before this week's start,
        ' seven days in all.
        StartDate.Date = datWeek.AddDays(-7)
        EndDate.Date = datWeek.AddDays(-1)
      Case Kernel.Strings.Text("CurrentMonth") : SetMonth(Today)
      Case Kernel.Strings.Text("LastMonth") : SetMonth(Today.AddMonths(-1))
      Case Kernel.Strings.Text("CurrentYear") : SetYear(Today)
      Case Kernel.Strings.Text("LastYear") : SetYear(Today.AddYears(-1))
    End Select
  End Sub

  Private Sub SetMonth(ByVal [Date] As Date)
    StartDate.Date = New Date([Date].Year, [Date].Month, 1)
    ' The current month ends today rather than at month end; a past month ends on its last day
    ' from DaysInMonth, e.g. day 28 for February in a non-leap year.
    If [Date] = Today Then EndDate.Date = Today _
      Else EndDate.Date = New Date([Date].Year, [Date].Month, Date.DaysInMonth( _
        [Date].Year, [Date].Month))
  End Sub

  Private Sub SetYear(ByVal [Date] As Date)
    StartDate.Date = New Date([Date].Year, 1, 1)
    ' As with SetMonth, the current year stops at today, while a past year runs to December 31.
    If [Date] = Today Then EndDate.Date = Today _
      Else EndDate.Date = New Date([Date].Year, 12, 31)
  End Sub
End Class
