Imports LorvoLio

Public Class EditTests
    <Fact>
    Public Sub NewNeedsACaptionAndATypeAndAddsUnderTheElementShown()
        Using Main As MainForm = Open(Sample())
            ' An empty caption keeps OK from closing, and so does a caption with no type chosen;
            ' selecting type item 1 lets OK close.
            OnNextWindow(Sub(Creator)
                             Tap(Creator, "OK")
                             Assert.Equal(DialogResult.None, Creator.DialogResult)
                             Creator.Controls.OfType(Of StringBox)().First().Text = "Fuel"
                             Tap(Creator, "OK")
                             Assert.Equal(DialogResult.None, Creator.DialogResult)
                             Creator.Controls.OfType(Of ListControl)().First().Controls.OfType(Of ListView)().First().Items(1).Selected = True
                             Tap(Creator, "OK")
                         End Sub)
            Tap(Main, "New")
            ' Fuel shows among the rows with 0 records, and the last child of Home must be a C
            ' element.
            Assert.Equal({"Food|2|12.5", "Fuel|0|0", "Rent|0|0"}, Rows(Main.List))
            Assert.Equal("C", Main.List.XmlElement.LastChild.Name)
        End Using
    End Sub

    <Fact>
    Public Sub NewInsideACategoryAddsARecord()
        Using Main As MainForm = Open(Sample())
            ' Row 1 is Rent; New there opens an editor with an amount and a caption, and only the
            ' new record shows, since Rent's record of 2000 is outside the range.
            Activate(Main.List, 1)
            OnNextWindow(Sub(Editor)
                             Editor.Controls.OfType(Of NumericBox)().First().Value = "3"
                             Editor.Controls.OfType(Of StringBox)().First().Text = "Gas"
                             Tap(Editor, "OK")
                         End Sub)
            Tap(Main, "New")
            Assert.Equal({Day(0) & "|Gas|3"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub EditChangesAGroupUnlessItsCaptionIsEmptyAndARecordInTheRecordEditor()
        Using Main As MainForm = Open(Sample())
            ' Edit on Food prefills its caption; a caption of one space is refused like an empty
            ' one.
            OnNextWindow(Sub(Editor)
                             Dim Caption As StringBox = Editor.Controls.OfType(Of StringBox)().First()
                             Assert.Equal("Food", Caption.Text)
                             Caption.Text = " "
                             Tap(Editor, "OK")
                             Assert.Equal(DialogResult.None, Editor.DialogResult)
                             Caption.Text = "Meals"
                             Tap(Editor, "OK")
                         End Sub)
            Choose(Main.List, 0, "MenuEdit")
            Assert.Equal({"Meals|2|12.5", "Rent|0|0"}, Rows(Main.List))

            ' Opens Food and then Shop, where row 0 is Milk, so the record editor changes its
            ' amount from 2 to 4.
            Activate(Main.List, 0)
            Activate(Main.List, 0)
            OnNextWindow(Sub(Editor)
                             Editor.Controls.OfType(Of NumericBox)().First().Value = "4"
                             Tap(Editor, "OK")
                         End Sub)
            Choose(Main.List, 0, "MenuEdit")
            Assert.Equal({Day(-1) & "|Milk|4", Day(0) & "|Bread|10.5"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAsksFirstWithNoAsTheDefaultAndTheMenuLeavesAnEmptyListAlone()
        Using Main As MainForm = Open(Sample())
            ' Rent lists nothing, so each menu item is chosen with no row and must do nothing;
            ' item 3 must still read the cut text afterwards, so the empty list started no cut.
            Activate(Main.List, 1)
            For Each Key As String In {"MenuEdit", "MenuDelete", "MenuHide", "MenuCut"}
                Choose(Main.List, -1, Key)
            Next
            Assert.Equal(Kernel.Strings.Text("MenuCut"), Main.List.ContextMenu.MenuItems(3).Text)
            Tap(Main, "Up")

            OnNextWindow(Sub(Question)
                             ' The question's text and default button are read from the message
                             ' box's private fields, and Button2 makes No the default.
                             Assert.Equal(Kernel.Strings.Text("DeleteConfirmationText"), Field(Question, "msgbox_text"))
                             Assert.Equal(MessageBoxDefaultButton.Button2, Field(Question, "msgbox_default"))
                             Question.DialogResult = DialogResult.No
                         End Sub)
            ' Answering No keeps both rows.
            Choose(Main.List, 1, "MenuDelete")
            Assert.Equal(2, Main.List.Items.Count)

            OnNextWindow(Sub(Question) Question.DialogResult = DialogResult.Yes)
            Choose(Main.List, 1, "MenuDelete")
            Assert.Equal({"Food|2|12.5"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub CutAndPasteMovesACategoryButNotIntoACategoryNorAGroupIntoItself()
        Using Main As MainForm = Open(Sample())
            Choose(Main.List, 1, "MenuCut")
            Activate(Main.List, 0)
            Activate(Main.List, 0)
            ' Rent is cut, and pasting inside Shop, a category, is refused with a message while
            ' the cut stays available.
            Assert.Equal(Kernel.Strings.Text("CategoryIntoCategory"), MessageShownBy(Sub() Choose(Main.List, -1, "MenuPaste")))

            Tap(Main, "Up")
            ' Pasting in Food puts Rent beside Shop; back at the root only Food is left, still
            ' 2|12.5, because Rent's only record is outside the range.
            Choose(Main.List, -1, "MenuPaste")
            Assert.Equal({"Rent|0|0", "Shop|2|12.5"}, Rows(Main.List))
            Tap(Main, "Up")
            Assert.Equal({"Food|2|12.5"}, Rows(Main.List))

            Choose(Main.List, 0, "MenuCut")
            Activate(Main.List, 0)
            ' A group cut and then pasted within itself is refused and stays at the root.
            Assert.Equal(Kernel.Strings.Text("GroupIntoItself"), MessageShownBy(Sub() Choose(Main.List, -1, "MenuPaste")))
            Tap(Main, "Up")
            Assert.Equal({"Food|2|12.5"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub CutAndPasteMovesARecordOnlyIntoACategory()
        Using Main As MainForm = Open(Sample())
            Activate(Main.List, 0)
            Activate(Main.List, 0)
            Choose(Main.List, 0, "MenuCut")
            OnNextWindow(Sub(Question) Question.DialogResult = DialogResult.Yes)
            ' After the cut, row 0 is deleted with Yes; the last asserts show Milk pasted into
            ' Rent and only Bread left in Food.
            Choose(Main.List, 0, "MenuDelete")
            Tap(Main, "Up")
            ' Food is a group, so a record pasted there is refused.
            Assert.Equal(Kernel.Strings.Text("RecordOutsideCategory"), MessageShownBy(Sub() Choose(Main.List, -1, "MenuPaste")))

            Tap(Main, "Up")
            Activate(Main.List, 1)
            Choose(Main.List, -1, "MenuPaste")
            Assert.Equal({Day(-1) & "|Milk|2"}, Rows(Main.List))
            Tap(Main, "Up")
            Assert.Equal({"Food|1|10.5", "Rent|1|2"}, Rows(Main.List))
            ' After the paste the menu offers cut again.
            Assert.Equal(Kernel.Strings.Text("MenuCut"), Main.List.ContextMenu.MenuItems(3).Text)
        End Using
    End Sub

    <Fact>
    Public Sub APasswordShowsWhatItProtectsUntilHidden()
        Using Main As MainForm = Open(Sample())
            OnNextWindow(Sub(Editor)
                             ' OK with no password is refused; entering x reveals Car, with its
                             ' one record of 100, between Food and Rent.
                             Tap(Editor, "OK")
                             Assert.Equal(DialogResult.None, Editor.DialogResult)
                             Editor.Controls.OfType(Of StringBox)().Last().Text = "x"
                             Tap(Editor, "OK")
                         End Sub)
            Tap(Main, "Password")
            Assert.Equal({"Food|2|12.5", "Car|1|100", "Rent|0|0"}, Rows(Main.List))

            ' Hide on row 1, Car, leaves it out once more.
            Choose(Main.List, 1, "MenuHide")
            Assert.Equal({"Food|2|12.5", "Rent|0|0"}, Rows(Main.List))
        End Using
    End Sub
End Class
