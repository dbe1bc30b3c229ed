' List row bound to one XML element: a group "G", a category "C" or a record "R". Groups and
' categories show their caption, the number of visible records beneath them and the sum of those
' amounts; CalculateRecords works these out once in the constructor through Constraint.IsVisible.
' Record rows show date, caption and amount read straight from attributes. Setters write the
' attribute and refresh the row, and CompareTo orders rows by the shared SortColumn.
Imports System.Windows.Forms
Imports System.Xml

Friend Class ListItem
  Inherits ListViewItem
  Implements IComparable

  ''' <summary>
  ''' Shared, so one setting drives every row's comparison; values 0, 1 and 2 select the three
  ''' columns, whose meaning differs between containers and records.
  ''' </summary>
  Private Shared intSortColumn As Integer
  Private iXmlElement As XmlElement
  Private intRecordCount As Integer
  Private decAmount As Decimal
  Private Column2 As New ListViewItem.ListViewSubItem
  Private Column3 As New ListViewItem.ListViewSubItem

  Friend Sub New(ByVal XmlElement As XmlElement)
    iXmlElement = XmlElement

    With SubItems
      .Add(Column2)
      .Add(Column3)
    End With

    ' Totals are computed only here, so a row reflects the Constraint window and passwords as they
    ' stood when it was built; later filter changes do not alter it.
    CalculateRecords(iXmlElement)
    Update()
  End Sub

  Friend Shared Property SortColumn() As Integer
    Get
      Return intSortColumn
    End Get
    Set(ByVal Value As Integer)
      intSortColumn = Value
    End Set
  End Property

  Friend Property Caption() As String
    Get
      Return iXmlElement.GetAttribute("c")
    End Get

    Set(ByVal Value As String)
      If Caption <> Value Then
        iXmlElement.SetAttribute("c", Value)
        Update()
      End If
    End Set
  End Property

  Friend Property Password() As String
    Get
      Return iXmlElement.GetAttribute("p")
    End Get

    Set(ByVal Value As String)
      If Password <> Value Then
        iXmlElement.SetAttribute("p", Value)
        Update()
      End If
    End Set
  End Property

  Friend Property [Date]() As Date
    Get
      Return Date.Parse(iXmlElement.GetAttribute("d"))
    End Get

    Set(ByVal Value As Date)
      If [Date] <> Value Then
        iXmlElement.SetAttribute("d", Value.ToShortDateString)
        Update()
      End If
    End Set
  End Property

  Friend Property Amount() As Decimal
    Get
      With iXmlElement
        Select Case .Name
          Case "G", "C"
            Return decAmount

          Case "R"
            Return Decimal.Parse(iXmlElement.GetAttribute("a"))
        End Select
      End With
    End Get

    Set(ByVal Value As Decimal)
      If Amount <> Value Then
        iXmlElement.SetAttribute("a", Value.ToString)
        Update()
      End If
    End Set
  End Property

  Friend ReadOnly Property Records() As Integer
    Get
      Return intRecordCount
    End Get
  End Property

  Friend ReadOnly Property XmlElement() As XmlElement
    Get
      Return iXmlElement
    End Get
  End Property

  Friend Function CompareTo(ByVal obj As Object) As Integer
    Dim objListItem As ListItem = CType(obj, ListItem)

    With iXmlElement
      Select Case .Name
        Case "G", "C"
          ' The operands are reversed (the other row's name against this one), so groups sort
          ' ahead of categories. For example, this "G" against another "C" gives
          ' "C".CompareTo("G") < 0.
          Dim intResult As Integer = objListItem.iXmlElement.Name.CompareTo(iXmlElement.Name)
          If intResult <> 0 Then Return intResult

          Select Case intSortColumn
            Case 0 : Return Caption.CompareTo(objListItem.Caption)
            Case 1 : Return intRecordCount.CompareTo(objListItem.intRecordCount)
            Case 2 : Return decAmount.CompareTo(objListItem.decAmount)
          End Select

        Case "R"
          Select Case intSortColumn
            Case 0 : Return [Date].CompareTo(objListItem.[Date])
            Case 1 : Return Caption.CompareTo(objListItem.Caption)
            Case 2 : Return Amount.CompareTo(objListItem.Amount)
          End Select
      End Select
    End With
  End Function

  Private Function IComparable_CompareTo(ByVal obj As Object) As Integer Implements _
    IComparable.CompareTo
    Return CompareTo(obj)
  End Function

  Private Shadows Sub Update()
    With iXmlElement
      Select Case .Name
        Case "G", "C"
          Text = Caption
          Column2.Text = intRecordCount.ToString
          Column3.Text = decAmount.ToString

          If .Name = "C" Then ImageIndex = 2 Else ImageIndex = 0

        Case "R"
          Text = [Date].ToShortDateString
          Column2.Text = Caption
          Column3.Text = Amount.ToString

          ImageIndex = 4
      End Select
    End With

    If Password <> Nothing Then ImageIndex += 1
  End Sub

  Private Sub CalculateRecords(ByVal XmlElement As XmlElement)
    With XmlElement
      Select Case .Name
        Case "G", "C"
          ' Recursion enters only visible children, so a hidden group or category drops its whole
          ' subtree from the counts, and records outside the date window are skipped.
          For Each objXmlElement As XmlElement In .ChildNodes
            If Constraint.IsVisible(objXmlElement) Then CalculateRecords(objXmlElement)
          Next

        Case "R"
          ' Values accumulate into this row's fields across the whole visible subtree. For
          ' example, a group whose categories hold visible records of 5 and 7 gets count 2 and
          ' amount 12.
          intRecordCount += 1
          decAmount += Decimal.Parse(XmlElement.GetAttribute("a"))
      End Select
    End With
  End Sub
End Class
