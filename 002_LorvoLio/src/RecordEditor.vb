' Dialog that creates or edits a record. Given a category "C", OnOK appends a new "R" child; given
' an "R", it rewrites that record's attributes. The fields are date, amount with a calculator,
' caption and password. For an existing record they start from the "d", "a", "c" and "p"
' attributes; otherwise the date defaults to today.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Friend Class RecordEditor
  Inherits Editor

  Private DateControl As New DateControl(Kernel.Strings.Text("Date") & ":", _
    68, Today)
  Private Calculator As New Calculator(New Point(82, 117))
  Private Amount As New NumericBox(Kernel.Strings.Text("Amount") & ":", _
    96, Calculator)
  Private CaptionBox As New StringBox(Kernel.Strings.Text("Caption") & ":", _
    124)
  Private PasswordBox As New StringBox(Kernel.Strings.Text("Password") & ":", _
    152)
  Private XmlElement As XmlElement

  Friend Sub New(ByVal XmlElement As XmlElement)
    MyBase.New(True, New Resource("main").Item("New Off"))

    With XmlElement
      If .Name = "R" Then
        DateControl.Date = Date.Parse(.GetAttribute("d"))
        ' The amount box and its calculator both receive the stored text, so the calculator starts
        ' from the same value.
        Amount.Value = .GetAttribute("a")
        Calculator.Value = .GetAttribute("a")
        CaptionBox.Text = .GetAttribute("c")
        PasswordBox.Text = .GetAttribute("p")
      End If
    End With

    Calculator.BringToFront()

    With Me
      .HeaderCaption = XmlElement.GetAttribute("c")
      .XmlElement = XmlElement
      With .Controls
        .Add(DateControl)
        .Add(Amount)
        .Add(Calculator)
        .Add(CaptionBox)
        .Add(PasswordBox)
      End With
    End With
  End Sub

  Protected Overrides Function OnOK() As Boolean
    Dim objXmlElement As XmlElement

    With XmlElement
      Select Case .Name
        Case "C"
          ' Under a category the new record is appended first and then filled in; no field is
          ' checked, so an empty caption is accepted.
          objXmlElement = .OwnerDocument.CreateElement("R")
          .AppendChild(objXmlElement)

        Case "R"
          objXmlElement = XmlElement
      End Select
    End With

    With objXmlElement
      ' The date is stored as short-date text in the current culture, matching the Date.Parse
      ' reads in Constraint and ListItem.
      .SetAttribute("d", DateControl.Date.ToShortDateString)
      .SetAttribute("a", Amount.Value)
      .SetAttribute("c", CaptionBox.Text)
      .SetAttribute("p", PasswordBox.Text)
    End With

    Return True
  End Function
End Class
