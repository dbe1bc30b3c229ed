' Base form for every screen: a borderless window 240 pixels wide, with a Header button strip and
' a status bar. Derived forms place buttons through AddButton and receive each tap in OnHeaderTap,
' which the Handles clause wires to Header.Tap for every subclass. The header image, caption and
' status text are write-only pass-throughs.
Imports System.Drawing
Imports System.Windows.Forms

Friend MustInherit Class FormBase
  Inherits Form

  Private WithEvents Header As New Header(Nothing)
  Private MainMenu As New MainMenu()
  Private StatusBar As New StatusBar(Graphics.ActiveBrush, 271)

  Protected MustOverride Sub OnHeaderTap(ByVal Name As String) Handles Header.Tap

  Protected Sub New(ByVal Editor As Boolean)
    Text = "Smart Money Demo"
    FormBorderStyle = Windows.Forms.FormBorderStyle.None

    ' Editor forms are 27 pixels shorter and get the main menu attached; other forms are full
    ' height and have no menu.
    If Editor Then
      Size = New Size(240, 268)
      Menu = MainMenu
    Else
      Size = New Size(240, 295)
    End If

    With Controls
      .Add(Header)
      .Add(StatusBar)
    End With
  End Sub

  Protected WriteOnly Property HeaderImage() As Image
    Set(ByVal Value As Image)
      Header.Image = Value
    End Set
  End Property

  Protected WriteOnly Property HeaderCaption() As String
    Set(ByVal Value As String)
      Header.Caption = Value
    End Set
  End Property

  Protected WriteOnly Property Status() As String
    Set(ByVal Value As String)
      StatusBar.Caption = Value
    End Set
  End Property

  Protected Sub AddButton(ByVal Name As String, ByVal ImageOff As Image, _
    ByVal ImageOn As Image, ByVal Left As Integer)
    Header.AddButton(New ImageButton(Name, ImageOff, ImageOn), Left)
  End Sub
End Class
