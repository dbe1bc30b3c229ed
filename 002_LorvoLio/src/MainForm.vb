' Main screen: a header of seven buttons over a List that browses the XML database, starting at
' Kernel.DatabaseElement. Header taps and List edit requests open editors through Kernel.ShowForm.
' Whenever an editor reports True, LoadObjects(Nothing) reloads the list so that filters,
' passwords and edits take effect. List_Loaded then refreshes the header caption and the date
' range shown in the status bar.
Imports System.Windows.Forms

Friend Class MainForm
  Inherits FormBase

  Friend WithEvents List As New List

  Friend Sub New()
    MyBase.New(False)

    With New Resource("main")
      AddButton("New", .Item("New Off"), .Item("New On"), 6)
      AddButton("Up", .Item("Up Off"), .Item("Up On"), 38)
      AddButton("Password", .Item("Password Off"), .Item("Password On"), 69)
      AddButton("Calendar", .Item("Calendar Off"), .Item("Calendar On"), 103)
      AddButton("Export", .Item("Export Off"), .Item("Export On"), 138)
      AddButton("Help", .Item("Help Off"), .Item("Help On"), 173)
      AddButton("Exit", .Item("Exit Off"), .Item("Exit On"), 205)
    End With

    Controls.Add(List)
    List.LoadObjects(Kernel.DatabaseElement)
  End Sub

  Private Sub List_Loaded() Handles List.Loaded
    HeaderCaption = List.XmlElement.GetAttribute("c")
    Status = Constraint.StartDate.ToShortDateString & " - " & _
      Constraint.EndDate.ToShortDateString
  End Sub

  Private Sub List_Edit(ByVal XmlElement As System.Xml.XmlElement) Handles _
    List.Edit
    With XmlElement
      Select Case .Name
        Case "G", "C"
          ' Groups and categories open ListObjectEditor and records open RecordEditor; other
          ' element names do nothing.
          If Kernel.ShowForm(New ListObjectEditor(XmlElement)) Then List.LoadObjects(Nothing)

        Case "R"
          If Kernel.ShowForm(New RecordEditor(XmlElement)) Then List.LoadObjects(Nothing)
      End Select
    End With
  End Sub

  Protected Overrides Sub OnHeaderTap(ByVal Name As String)
    Select Case Name
      Case "New"
        With List
          ' What "New" creates depends on the level shown: under "D" or "G" a group or category,
          ' under "C" a record, and nothing for any other name.
          Select Case .XmlElement.Name
            Case "D", "G"
              If Kernel.ShowForm(New ListObjectCreator(.XmlElement)) Then List.LoadObjects(Nothing)

            Case "C"
              If Kernel.ShowForm(New RecordEditor(.XmlElement)) Then List.LoadObjects(Nothing)
          End Select
        End With

      Case "Up"
        List.MoveUp()

      Case "Password"
        ' PasswordEditor adds to Constraint.PasswordList, and the reload rebuilds the rows so that
        ' matching protected items are shown and counted.
        If Kernel.ShowForm(New PasswordEditor) Then List.LoadObjects(Nothing)

      Case "Calendar"
        If Kernel.ShowForm(New DateRangeEditor) Then List.LoadObjects(Nothing)

      Case "Export"
        List.Export()

      Case "Help"
        Kernel.ShowForm(New HelpForm)

      Case "Exit"
        Kernel.Disposing = True
        Close()
    End Select
  End Sub
End Class
