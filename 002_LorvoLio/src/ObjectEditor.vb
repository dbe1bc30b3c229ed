' Base for dialogs that edit a caption and a password while holding the XML element a subclass
' works on. It places two StringBox fields at configurable heights, exposes their text as Caption
' and Password, and lets a subclass hide the caption box. Subclasses set XmlElement and implement
' OnOK to write the fields back.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

Friend MustInherit Class ObjectEditor
  Inherits Editor

  Private iXmlElement As XmlElement

  Private CaptionBox As StringBox
  Private PasswordBox As StringBox

  Protected Sub New(Optional ByVal Image As Image = Nothing, _
    Optional ByVal CaptionTop As Integer = 68, _
    Optional ByVal PasswordTop As Integer = 96)
    ' Passing True gives these dialogs FormBase's shorter editor size and the main menu.
    MyBase.New(True, Image)

    ' The boxes are built here rather than as field initializers because their top positions come
    ' from the constructor arguments; PasswordEditor moves the password box to 68, where the
    ' caption would sit.
    CaptionBox = New StringBox(Kernel.Strings.Text("Caption") & ":", _
      CaptionTop)
    PasswordBox = New StringBox(Kernel.Strings.Text("Password") & ":", _
      PasswordTop)

    With Controls
      .Add(CaptionBox)
      .Add(PasswordBox)
    End With
  End Sub

  Protected WriteOnly Property CaptionBoxVisible() As Boolean
    Set(ByVal Value As Boolean)
      CaptionBox.Visible = Value
    End Set
  End Property

  Protected Property XmlElement() As XmlElement
    Get
      Return iXmlElement
    End Get

    Set(ByVal Value As XmlElement)
      iXmlElement = Value
    End Set
  End Property

  Protected Property Caption() As String
    Get
      Return CaptionBox.Text
    End Get

    Set(ByVal Value As String)
      CaptionBox.Text = Value
    End Set
  End Property

  Protected Property Password() As String
    Get
      Return PasswordBox.Text
    End Get

    Set(ByVal Value As String)
      PasswordBox.Text = Value
    End Set
  End Property
End Class
