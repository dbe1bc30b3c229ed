' Dialog that edits the caption and password of an existing group or category in place. The fields
' start from the element's "c" and "p" attributes, and OnOK writes them back only when the caption
' is not empty.
Imports System.Xml

Friend Class ListObjectEditor
  Inherits ObjectEditor

  Friend Sub New(ByVal XmlElement As XmlElement)
    MyBase.New(New Resource("main").Item("New Off"))

    With XmlElement
      Caption = .GetAttribute("c")
      Password = .GetAttribute("p")
    End With

    With Me
      .HeaderCaption = XmlElement.GetAttribute("c")
      .XmlElement = XmlElement
    End With
  End Sub

  Protected Overrides Function OnOK() As Boolean
    If Caption = Nothing Then Return False

    With XmlElement
      .SetAttribute("c", Caption)
      .SetAttribute("p", Password)
    End With

    Return True
  End Function
End Class
