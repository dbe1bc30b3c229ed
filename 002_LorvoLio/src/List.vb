''' <summary>
''' Shows the children of one element of an XML tree of D, G, C and R elements as rows in a sortable
''' three-column list. Tapping a group row drills into its children, and tapping a category row
''' drills into all of its records. Each load keeps only elements that Constraint.IsVisible accepts,
''' wraps them in ListItem objects held in Rows, sorts them and copies them into Items. A context
''' menu edits, deletes, hides or cuts the focused row, and a cut element is later pasted under
''' whichever element is shown. Export appends the current rows to a text file.
''' </summary>
Friend Class List
    Inherits ListView

    ''' <summary>
    ''' Raised with the focused row's element when Edit is chosen; the list itself changes nothing.
    ''' </summary>
    Friend Event Edit(ByVal XmlElement As Xml.XmlElement)
    Friend Event Loaded()

    Private WithEvents Menu As New ContextMenu()

    Private Shared IconList As New ImageList 'Список изображений
    ''' <summary>
    ''' Built once for every List: the six icons are added in this order, so they take indices 0 to
    ''' 5, an element kind followed by its hidden variant.
    ''' </summary>
    Shared Sub New()
        Dim rm As Resource
        With IconList
            .ImageSize = New Size(16, 14)
            rm = New Resource("icons")
            .Images.Add(rm.Item("Group"))
            .Images.Add(rm.Item("Group Hidden"))
            .Images.Add(rm.Item("Category"))
            .Images.Add(rm.Item("Category Hidden"))
            .Images.Add(rm.Item("Record"))
            .Images.Add(rm.Item("Record Hidden"))
            rm = Nothing
        End With
    End Sub

    ''' <summary>
    ''' ListItem rows of the current load, kept apart from Items so they can be sorted or reversed
    ''' and copied back by Fill; Export reads them in display order.
    ''' </summary>
    Private Rows As New ArrayList

    ''' <summary>
    ''' Element whose children or records are shown, and the target of a paste.
    ''' </summary>
    Private iXmlElement As Xml.XmlElement

    ''' <summary>
    ''' Menu items are told apart only by their localized text, so the Cut item later becomes Paste
    ''' just by changing that text.
    ''' </summary>
    Friend Sub New()

        With Kernel.Strings
            AttachMenu(.Text("MenuEdit"))
            AttachMenu(.Text("MenuDelete"))
            AttachMenu(.Text("MenuHide"))
            AttachMenu(.Text("MenuCut"))
        End With

        With Columns
            .Add(Kernel.Strings.Text("Caption"), 93, HorizontalAlignment.Left)
            .Add(Kernel.Strings.Text("Records"), 65, HorizontalAlignment.Left)
            .Add(Kernel.Strings.Text("Amount"), 65, HorizontalAlignment.Left)
        End With

        With Me
            .View = View.Details
            .Activation = ItemActivation.OneClick
            .FullRowSelect = True
            .Location = New Point(0, 60)
            .Size = New Size(240, 210)
            .SmallImageList = IconList
            .ContextMenu = Menu
        End With

    End Sub

    Friend ReadOnly Property XmlElement() As Xml.XmlElement
        Get
            Return iXmlElement
        End Get
    End Property

    ''' <summary>
    ''' Element cut through the menu and waiting to be pasted; Nothing when no cut is pending.
    ''' </summary>
    Dim iMovingElement As Xml.XmlElement
    ''' <summary>
    ''' Group rows open their children and category rows open every R element below them; record
    ''' rows and other kinds do nothing.
    ''' </summary>
    Protected Overrides Sub OnItemActivate(ByVal e As System.EventArgs)

        With DirectCast(Items(SelectedIndices(0)), ListItem)
            Select Case .XmlElement.Name
                Case "G" : LoadObjects(.XmlElement)
                Case "C" : LoadRecords(.XmlElement)
            End Select
        End With

    End Sub

    ''' <summary>
    ''' With no argument it reloads the element already shown, as after a delete, hide or paste.
    ''' Headings follow that element's kind: Caption and Records for D and G, Date and Caption for
    ''' C; the third stays Amount.
    ''' </summary>
    Friend Sub LoadObjects(Optional ByVal XmlElement As Xml.XmlElement = Nothing)
        If Not XmlElement Is Nothing Then iXmlElement = XmlElement

        With iXmlElement
            Select Case .Name
                Case "D", "G"
                    With Columns
                        .Item(0).Text = Kernel.Strings.Text("Caption")
                        .Item(1).Text = Kernel.Strings.Text("Records")
                    End With
                Case "C"
                    With Columns
                        .Item(0).Text = Kernel.Strings.Text("Date")
                        .Item(1).Text = Kernel.Strings.Text("Caption")
                    End With
            End Select

            If Not iXmlElement Is Nothing Then Load(.ChildNodes)
        End With
    End Sub

    ''' <summary>
    ''' GetElementsByTagName returns R elements at any depth below the element, not only its
    ''' children.
    ''' </summary>
    Friend Sub LoadRecords(Optional ByVal XmlElement As Xml.XmlElement = Nothing)
        If Not XmlElement Is Nothing Then iXmlElement = XmlElement

        With Columns
            .Item(0).Text = Kernel.Strings.Text("Date")
            .Item(1).Text = Kernel.Strings.Text("Caption")
        End With

        If Not iXmlElement Is Nothing Then Load(iXmlElement.GetElementsByTagName("R"))
    End Sub

    ''' <summary>
    ''' Climbs one level by showing the parent's children; at the root D it does nothing.
    ''' </summary>
    Friend Sub MoveUp()
        If iXmlElement.Name <> "D" Then LoadObjects(CType(iXmlElement.ParentNode, Xml.XmlElement))
    End Sub

    ''' <summary>
    ''' A header line names the element's c attribute and the Constraint date range, then each row
    ''' becomes a tab-separated line; a group Food with 3 records and amount 12.5 gives GROUP, Food,
    ''' 3, 12.5.
    ''' </summary>
    Friend Sub Export()
        Dim strCaption As String = iXmlElement.GetAttribute("c")
        Dim strText As String = Kernel.Strings.Text("StatisticsOn") & " '" & strCaption & "' (" & Constraint.StartDate.ToShortDateString & " - " & Constraint.EndDate.ToShortDateString & ")" & vbCrLf

        Dim Item As ListItem

        For Each Item In Rows
            With Item
                Select Case .XmlElement.Name
                    Case "G"
                        strText = strText & "GROUP" & vbTab & _
                            .Caption & vbTab & .Records.ToString & vbTab & .Amount.ToString & _
                            vbCrLf
                    Case "C"
                        strText = strText & "CATEGORY" & vbTab & _
                            .Caption & vbTab & .Records.ToString & vbTab & .Amount.ToString & _
                            vbCrLf
                    Case "R"
                        strText = strText & "RECORD" & vbTab & _
                            .[Date].ToShortDateString & vbTab & .Caption & vbTab & .Amount.ToString & _
                            vbCrLf

                End Select
            End With
        Next

        ' The file is named after the caption under Kernel.Path and opened for appending in
        ' UTF-16, so repeated exports accumulate in one file.
        Dim StreamWriter As New System.IO.StreamWriter(Kernel.Path & strCaption & ".txt", True, System.Text.Encoding.Unicode)
        Try
            StreamWriter.Write(strText)
            StreamWriter.Flush()
        Finally
            StreamWriter.Close()
        End Try
    End Sub

    Private Sub Menu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The action applies to the focused row, not necessarily to every selected one. With no
        ' focused row, as in an empty list, only Paste has something to act on.
        Dim Item As ListItem = DirectCast(FocusedItem, ListItem)

        With DirectCast(sender, MenuItem)
            If Item Is Nothing And .Text <> Kernel.Strings.Text("MenuPaste") Then Exit Sub
            Select Case .Text
                Case Kernel.Strings.Text("MenuEdit")
                    RaiseEvent Edit(Item.XmlElement)

                Case Kernel.Strings.Text("MenuDelete")
                    If Windows.Forms.MessageBox.Show(Kernel.Strings.Text("DeleteConfirmationText"), Kernel.Strings.Text("DeleteConfirmationTitle"), _
                        MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) = _
                        DialogResult.Yes Then
                        ' Removes the element together with all its descendants from the document
                        ' before the view reloads.
                        Item.XmlElement.ParentNode.RemoveChild(Item.XmlElement)
                        LoadObjects()
                    End If

                Case Kernel.Strings.Text("MenuHide")
                    ' GetAttribute gives an empty string when p is absent, and Visual Basic
                    ' compares Nothing to a string as empty, so only elements with a password are
                    ' affected.
                    Dim strPassword As String = Item.XmlElement.GetAttribute("p")

                    If strPassword <> Nothing Then
                        Constraint.PasswordList.Remove(strPassword)
                        LoadObjects()
                    End If

                Case Kernel.Strings.Text("MenuCut")
                    ' Nothing moves yet; the element stays in place until Paste, and the changed
                    ' text turns this item's next click into a paste.
                    iMovingElement = Item.XmlElement
                    .Text = Kernel.Strings.Text("MenuPaste")

                Case Kernel.Strings.Text("MenuPaste")
                    ' Groups may not go into a category or into themselves, categories not into a
                    ' category, and records only into a category; a refused paste leaves the cut
                    ' pending.
                    Select Case iMovingElement.Name
                        Case "G" 'Может ли текущий объект содержать группы

                            If iXmlElement.Name = "C" Then
                                Windows.Forms.MessageBox.Show(Kernel.Strings.Text("GroupIntoCategory"), Kernel.Strings.Text("Exception"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                            ' Nor into itself or one of its own groups.
                            If iXmlElement Is iMovingElement Or iMovingElement.CreateNavigator.IsDescendant(iXmlElement.CreateNavigator) Then
                                Windows.Forms.MessageBox.Show(Kernel.Strings.Text("GroupIntoItself"), Kernel.Strings.Text("Exception"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If

                        Case "C"
                            If iXmlElement.Name = "C" Then
                                Windows.Forms.MessageBox.Show(Kernel.Strings.Text("CategoryIntoCategory"), Kernel.Strings.Text("Exception"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If

                        Case "R"
                            If Not iXmlElement.Name = "C" Then
                                Windows.Forms.MessageBox.Show(Kernel.Strings.Text("RecordOutsideCategory"), Kernel.Strings.Text("Exception"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If

                    End Select

                    ' AppendChild detaches the element from its old parent, if it was not deleted
                    ' since the cut, before adding it under the element now shown.
                    iXmlElement.AppendChild(iMovingElement)

                    iMovingElement = Nothing
                    LoadObjects()
                    .Text = Kernel.Strings.Text("MenuCut")

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Every item shares Menu_Click, which dispatches on the clicked item's text.
    ''' </summary>
    Private Sub AttachMenu(ByVal Caption As String)
        Dim MenuItem As New MenuItem
        MenuItem.Text = Caption
        AddHandler MenuItem.Click, AddressOf Menu_Click
        Menu.MenuItems.Add(MenuItem)
    End Sub

    Private blnDescending As Boolean
    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        ' Tapping the sorted column again toggles direction: Reverse turns the ascending rows
        ' around, and Sort restores ascending order. A new column is sorted through
        ' ArrayList.Sort, which uses the rows' own comparison after SortColumn is set.
        If ListItem.SortColumn = e.Column Then
            blnDescending = Not blnDescending
            If blnDescending Then
                Rows.Reverse()
            Else
                Rows.Sort()
            End If
        Else
            ListItem.SortColumn = e.Column
            Rows.Sort()
        End If
        Fill()
    End Sub

    ''' <summary>
    ''' Each load resets the sort to column 0 ascending, discarding any column chosen before.
    ''' </summary>
    Private Sub Load(ByVal XmlNodeList As Xml.XmlNodeList)

        Rows.Clear()

        Dim XmlElement As Xml.XmlElement
        For Each XmlElement In XmlNodeList
            If Constraint.IsVisible(XmlElement) Then
                Rows.Add(New ListItem(XmlElement))
            End If
        Next

        ListItem.SortColumn = 0
        blnDescending = False
        Rows.Sort()
        Fill()

        RaiseEvent Loaded()
    End Sub

    Private Sub Fill()
        Items.Clear()
        BeginUpdate()

        Dim Row As ListItem
        For Each Row In Rows
            Items.Add(Row)
        Next
        EndUpdate()
    End Sub

End Class
