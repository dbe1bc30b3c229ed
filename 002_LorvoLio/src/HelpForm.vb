' Help dialog that shows the localized manual text in a vertically scrolling multiline box under
' the header; OK and Cancel both simply close it.
Imports System.Windows.Forms
Friend Class HelpForm
  Inherits Editor

  Private WithEvents TextBox As New System.Windows.Forms.TextBox

  Friend Sub New()
    ' The third argument disables the Help button, so tapping it here does nothing.
    MyBase.New(False, New Resource("main").Item("Help Off"), True)

    With Me
      .HeaderCaption = Kernel.Strings.Text("Help")
      .Controls.Add(TextBox)
    End With

    With TextBox
      .Top = 60
      .Left = 0
      .Width = 240
      .Height = 210
      .Multiline = True
      .ScrollBars = ScrollBars.Vertical
      .BackColor = Graphics.BackgroundColor
      .Text = Kernel.Strings.Text("Manual")
    End With
  End Sub

  Protected Overrides Function OnOK() As Boolean
    Return True
  End Function
End Class
