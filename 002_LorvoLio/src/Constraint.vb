' Holds the shared date window and the entered passwords that decide which XML elements the lists
' show and count. IsVisible first rejects "R" elements whose "d" date lies outside
' StartDate..EndDate. It then admits an element whose "p" attribute is empty, or one whose
' password equals an entry added to PasswordList.
Imports System.Xml

Friend Module Constraint
  Private iPasswordList As New ArrayList
  Private datStartDate As Date = #1/1/2004#
  ''' <summary>
  ''' The initial end date is fixed when the module is first used and changes only through the
  ''' EndDate setter.
  ''' </summary>
  Private datEndDate As Date = Today

  Friend Property StartDate() As Date
    Get
      Return datStartDate
    End Get

    Set(ByVal Value As Date)
      datStartDate = Value
    End Set
  End Property

  Friend Property EndDate() As Date
    Get
      Return datEndDate
    End Get

    Set(ByVal Value As Date)
      datEndDate = Value
    End Set
  End Property

  Friend ReadOnly Property PasswordList() As ArrayList
    Get
      Return iPasswordList
    End Get
  End Property

  Friend Function IsVisible(ByVal XmlElement As XmlElement) As Boolean
    Dim strPassword As String

    With XmlElement
      If .Name = "R" Then
        ' Date.Parse uses the current culture; RecordEditor and ListItem write "d" with
        ' ToShortDateString, so reading and writing share that format.
        Dim datRecord As Date = Date.Parse(.GetAttribute("d"))
        ' Both bounds are inclusive, so a record dated exactly on StartDate or EndDate stays
        ' visible.
        If datRecord < StartDate OrElse datRecord > EndDate Then Return False
      End If

      strPassword = .GetAttribute("p")
    End With

    If strPassword = Nothing Then Return True

    For Each strItem As String In PasswordList
      If strPassword = strItem Then Return True
    Next

    Return False
  End Function
End Module
