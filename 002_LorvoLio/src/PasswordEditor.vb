''' <summary>
''' Dialog that asks for one password and, on OK, appends it to Constraint.PasswordList, so elements
''' carrying that password become visible once the list reloads. An empty entry keeps the dialog
''' open, while a repeated one is simply added again.
''' </summary>
Friend Class PasswordEditor
  Inherits ObjectEditor

  Friend Sub New()
    MyBase.New(New Resource("main").Item("Password Off"), PasswordTop:=68)

    With Me
      .HeaderCaption = Kernel.Strings.Text("ShowHidden")
      .CaptionBoxVisible = False
    End With
  End Sub

  Protected Overrides Function OnOK() As Boolean
    If Password = Nothing Then Return False
    Constraint.PasswordList.Add(Password)
    Return True
  End Function
End Class
