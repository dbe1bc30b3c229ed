' Dialog that creates a child group or category under the given element from a caption, an
' optional password and a chosen type. OnOK appends a new "G" or "C" element carrying "c" and "p"
' attributes. It keeps the dialog open while the caption is empty or no type is selected.
Imports System.Xml

Friend Class ListObjectCreator
  Inherits ObjectEditor

  Private TypeList As New ListControl(Kernel.Strings.Text("Type") & ":", _
    124, 34)

  Friend Sub New(ByVal XmlElement As XmlElement)
    MyBase.New(New Resource("main").Item("New Off"))

    With TypeList
      .AddItem(Kernel.Strings.Text("Group"), 0)
      .AddItem(Kernel.Strings.Text("Category"), 1)
    End With

    With Me
      .HeaderCaption = XmlElement.GetAttribute("c")
      .XmlElement = XmlElement
      .Controls.Add(TypeList)
    End With
  End Sub

  Protected Overrides Function OnOK() As Boolean
    If Caption = Nothing OrElse TypeList.SelectedItem = Nothing Then Return False

    Dim objXmlElement As XmlElement

    With XmlElement
      With .OwnerDocument
        ' The selected text is matched against the same localized captions that were added in New.
        Select Case TypeList.SelectedItem
          Case Kernel.Strings.Text("Group") : objXmlElement = .CreateElement("G")
          Case Kernel.Strings.Text("Category") : objXmlElement = .CreateElement("C")
        End Select
      End With

      ' The element comes from the parent's OwnerDocument, which lets it be appended to that
      ' parent; its attributes are set afterwards.
      .AppendChild(objXmlElement)
    End With

    With objXmlElement
      .SetAttribute("c", Caption)
      .SetAttribute("p", Password)
    End With

    Return True
  End Function
End Class
