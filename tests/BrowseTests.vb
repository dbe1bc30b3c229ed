Imports LorvoLio

Public Class BrowseTests
    <Fact>
    Public Sub StartShowsTheVisibleGroupsAndCategoriesOfTheRoot()
        ' Open clears the passwords and starts the range on 1/1/2004, so Car (password x) is left
        ' out and Rent shows 0 records and 0, its only record being of 2000; Food counts Bread and
        ' Milk, 10.5 + 2 = 12.5.
        Using Main As MainForm = Open(Sample())
            Assert.Equal({"Food|2|12.5", "Rent|0|0"}, Rows(Main.List))
            Assert.Equal("Home", Field(Main.Controls.OfType(Of Header)().First(), "strCaption"))
            Assert.Equal(#1/1/2004#.ToShortDateString & " - " & Day(0), _
                Field(Main.Controls.OfType(Of StatusBar)().First(), "strCaption"))
        End Using
    End Sub

    <Fact>
    Public Sub ATapOpensAGroupOrCategoryAndUpStopsAtTheRoot()
        Using Main As MainForm = Open(Sample())
            Activate(Main.List, 0)
            Assert.Equal({"Shop|2|12.5"}, Rows(Main.List))
            Activate(Main.List, 0)
            ' Records show date, caption and amount, and yesterday's Milk comes first although the
            ' document holds Bread first.
            Assert.Equal({Day(-1) & "|Milk|2", Day(0) & "|Bread|10.5"}, Rows(Main.List))

            ' From Shop the first Up reaches Food and the second reaches Home; the third, at the
            ' root, must leave Home shown.
            Tap(Main, "Up")
            Tap(Main, "Up")
            Tap(Main, "Up")
            Assert.Equal("Home", Main.List.XmlElement.GetAttribute("c"))
            Assert.Equal({"Food|2|12.5", "Rent|0|0"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub AColumnTapSortsByItAndASecondTapReverses()
        Using Main As MainForm = Open(Sample())
            Activate(Main.List, 0)
            Activate(Main.List, 0)
            ' Column 1 is the caption, so Bread sorts before Milk; the second tap on the same
            ' column turns the order back.
            Raise(Main.List, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal({Day(0) & "|Bread|10.5", Day(-1) & "|Milk|2"}, Rows(Main.List))
            Raise(Main.List, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal({Day(-1) & "|Milk|2", Day(0) & "|Bread|10.5"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub GroupsComeBeforeCategoriesWhateverTheColumn()
        ' The document lists category A before group B, yet group B is expected first.
        Using Main As MainForm = Open("<D c='Home'><C c='A'><R d='" & Day(0) & "' a='9' c=''/></C><G c='B'/></D>")
            Raise(Main.List, "OnColumnClick", New ColumnClickEventArgs(2))
            Assert.Equal({"B|0|0", "A|1|9"}, Rows(Main.List))
        End Using
    End Sub

    <Fact>
    Public Sub ExportAppendsTheRowsShownToTheCaptionsFileInUtf16()
        Dim File As String = Kernel.Path & "Home.txt"
        ' With the file deleted first, the two taps must leave exactly two copies of the block, so
        ' each export appends to the file.
        IO.File.Delete(File)
        Using Main As MainForm = Open(Sample())
            Tap(Main, "Export")
            Tap(Main, "Export")
        End Using

        Dim Heading As String = "Statistics on 'Home' (" & #1/1/2004#.ToShortDateString & " - " & Day(0) & ")" & vbCrLf
        Dim Block As String = Heading & "GROUP" & vbTab & "Food" & vbTab & "2" & vbTab & "12.5" & vbCrLf & _
            "CATEGORY" & vbTab & "Rent" & vbTab & "0" & vbTab & "0" & vbCrLf
        Assert.Equal(Block & Block, IO.File.ReadAllText(File, Text.Encoding.Unicode))
        ' FF FE is the byte order mark of little-endian UTF-16, which Encoding.Unicode writes.
        Assert.Equal({&HFF, &HFE}, IO.File.ReadAllBytes(File).Take(2).Select(Function(B) CInt(B)).ToArray())
    End Sub

    <Fact>
    Public Sub HelpShowsTheManualAndOKClosesIt()
        Dim Shown As String = Nothing
        Using Main As MainForm = Open(Sample())
            ' The reply is queued before the tap because Help opens modally and the tap returns
            ' only once Help closes.
            OnNextWindow(Sub(Help)
                             Shown = Help.Controls.OfType(Of TextBox)().First().Text
                             Tap(Help, "OK")
                         End Sub)
            Tap(Main, "Help")
        End Using
        Assert.Equal(Kernel.Strings.Text("Manual"), Shown)
    End Sub

    <Fact>
    Public Sub ExitSavesWhatWasChangedForTheNextStart()
        Dim File As String = Kernel.Path & "Data.xml"
        Dim Shipped As String = IO.File.ReadAllText(File)
        ' The shipped data file is kept and written back in Finally, so the sample replaces it
        ' only for this run.
        IO.File.WriteAllText(File, Sample())
        Try
            ' Kernel.Main runs the main window itself, so the reply acts on that window; Exit
            ' closes it, and Main then saves the document to Data.xml.
            OnNextWindow(Sub(Main)
                             Dim List As List = DirectCast(Main, MainForm).List
                             ' Cuts Rent from the root, opens Food and pastes with no row chosen.
                             Choose(List, 1, "MenuCut")
                             Activate(List, 0)
                             Choose(List, -1, "MenuPaste")
                             Tap(Main, "Exit")
                         End Sub)
            Kernel.Main()

            Dim Saved As New XmlDocument
            Saved.Load(File)
            ' Rent must be Food's second category, after Shop.
            Assert.Equal("Rent", Saved.SelectSingleNode("/D/G[@c='Food']/C[2]/@c").Value)
        Finally
            IO.File.WriteAllText(File, Shipped)
        End Try
    End Sub
End Class
