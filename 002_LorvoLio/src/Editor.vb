' Base for modal dialogs: adds Cancel, OK and Help buttons to the FormBase header and turns taps
' on them into a dialog result. A subclass supplies OnOK. Returning False keeps the dialog open,
' and returning True sets DialogResult to OK.
Imports System.Drawing
Imports System.Windows.Forms

Friend MustInherit Class Editor
  Inherits FormBase

  Private blnDisableHelp As Boolean

  Protected MustOverride Function OnOK() As Boolean

  Protected Sub New(ByVal Editor As Boolean, ByVal Image As Image, _
    Optional ByVal DisableHelp As Boolean = False)
    ' Editor is passed through to FormBase, which uses it to choose between the shorter size with
    ' a menu and the full-height size.
    MyBase.New(Editor)

    With New Resource("main")
      AddButton("Cancel", .Item("Cancel Off"), .Item("Cancel On"), 155)
      AddButton("OK", .Item("OK Off"), .Item("OK On"), 182)
      AddButton("Help", .Item("Help Off"), .Item("Help On"), 208)
    End With

    With Me
      .HeaderImage = Image
      .ControlBox = False
      .BackColor = Graphics.BackgroundColor
    End With

    blnDisableHelp = DisableHelp
  End Sub

  Protected Overrides Sub OnHeaderTap(ByVal Name As String)
    Select Case Name
      Case "Help"
        ' HelpForm passes DisableHelp so that its own Help button does not open another help form.
        If blnDisableHelp = False Then _
          Kernel.ShowForm(New HelpForm)

      Case "Cancel"
        DialogResult = Windows.Forms.DialogResult.Cancel

      Case "OK"
        If OnOK() Then DialogResult = Windows.Forms.DialogResult.OK
    End Select
  End Sub
End Class
