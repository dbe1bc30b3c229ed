Imports System.Reflection
Imports LorvoLio

''' <summary>
''' Drives the program's windows as a user would: stylus taps go in as mouse messages, and a reply
''' waits for each modal dialog to open.
''' </summary>
Friend Module Ui
    ''' <summary>
    ''' Loads Xml as the data document, resets the session's filters and opens the main window.
    ''' </summary>
    Friend Function Open(ByVal Xml As String) As MainForm
        Dim Document As New XmlDocument
        Document.LoadXml(Xml)
        Kernel.DatabaseElement = Document.DocumentElement
        Constraint.StartDate = #1/1/2004#
        Constraint.EndDate = Today
        Constraint.PasswordList.Clear()

        Dim Main As New MainForm
        Main.Show()
        Return Main
    End Function

    ''' <summary>
    ''' A short date Offset days from today, as the program writes it.
    ''' </summary>
    Friend Function Day(ByVal Offset As Integer) As String
        Return Today.AddDays(Offset).ToShortDateString
    End Function

    ''' <summary>
    ''' Home holds a group Food with one category of two records, a category Car hidden by the
    ''' password x, and a category Rent whose only record lies before the default date range.
    ''' </summary>
    Friend Function Sample() As String
        Return "<D c='Home'><G c='Food'><C c='Shop'>" & _
            "<R d='" & Day(0) & "' a='10.5' c='Bread' p=''/><R d='" & Day(-1) & "' a='2' c='Milk'/>" & _
            "</C></G><C c='Car' p='x'><R d='" & Day(0) & "' a='100' c='Fuel'/></C>" & _
            "<C c='Rent'><R d='1/1/2000' a='500' c='Old'/></C></D>"
    End Function

    ''' <summary>
    ''' A stylus tap: button down and up in the middle of Control.
    ''' </summary>
    Friend Sub Click(ByVal Control As Control)
        Dim WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim Point As New IntPtr(Control.Height \ 2 * &H10000 + Control.Width \ 2)
        WndProc.Invoke(Control, {Message.Create(Control.Handle, &H201, New IntPtr(1), Point)})
        WndProc.Invoke(Control, {Message.Create(Control.Handle, &H202, IntPtr.Zero, Point)})
        Rethrow()
    End Sub

    ''' <summary>
    ''' Taps the header button Name of Form.
    ''' </summary>
    Friend Sub Tap(ByVal Form As Form, ByVal Name As String)
        Click(Form.Controls.OfType(Of Header)().First().GetButton(Name))
    End Sub

    Private Failure As Exception

    ''' <summary>
    ''' Runs Reply on the window that opens next, from inside its message loop, once it is shown. What
    ''' Reply throws cancels that window, and the tap that opened it throws it again.
    ''' </summary>
    Friend Sub OnNextWindow(ByVal Reply As Action(Of Form))
        Dim Timer As New Timer With {.Interval = 50}
        AddHandler Timer.Tick, _
            Sub()
                Dim Window As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(F) F.Visible)
                If Window Is Nothing Then Return
                Timer.Dispose()
                Try
                    Reply(Window)
                Catch Exception As Exception
                    Failure = Exception
                    Window.DialogResult = DialogResult.Cancel
                End Try
            End Sub
        Timer.Start()
    End Sub

    ''' <summary>
    ''' The text of the message box that Action shows, which is answered with OK.
    ''' </summary>
    Friend Function MessageShownBy(ByVal Action As Action) As String
        Dim Text As String = Nothing
        OnNextWindow(Sub(Box)
                         Text = Field(Box, "msgbox_text")
                         Box.DialogResult = DialogResult.OK
                     End Sub)
        Action()
        Return Text
    End Function

    Private Sub Rethrow()
        Dim Exception As Exception = Failure
        Failure = Nothing
        If Exception IsNot Nothing Then Throw New Exception("In a window's reply", Exception)
    End Sub

    ''' <summary>
    ''' Taps a row of List, as one-click activation opens it.
    ''' </summary>
    Friend Sub Activate(ByVal List As List, ByVal Index As Integer)
        List.Items(Index).Selected = True
        Raise(List, "OnItemActivate", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Chooses the context menu item with the text of Key on row Index of List.
    ''' </summary>
    Friend Sub Choose(ByVal List As List, ByVal Index As Integer, ByVal Key As String)
        If Index >= 0 Then List.FocusedItem = List.Items(Index)
        List.ContextMenu.MenuItems.Cast(Of MenuItem)().First(Function(M) M.Text = Kernel.Strings.Text(Key)).PerformClick()
        Rethrow()
    End Sub

    ''' <summary>
    ''' Calls a protected event method of Target, such as a list's OnColumnClick, or an installer's
    ''' OnAfterInstall as installutil does.
    ''' </summary>
    Friend Sub Raise(ByVal Target As Object, ByVal Method As String, ByVal Argument As Object)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, {Argument})
    End Sub

    ''' <summary>
    ''' The rows of a list, each as its columns joined by "|".
    ''' </summary>
    Friend Function Rows(ByVal List As ListView) As String()
        Return List.Items.Cast(Of ListViewItem)().Select( _
            Function(I) String.Join("|", I.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(S) S.Text))).ToArray()
    End Function

    ''' <summary>
    ''' A private field of a control, such as the text that it draws itself.
    ''' </summary>
    Friend Function Field(ByVal Control As Object, ByVal Name As String) As Object
        Return Control.GetType().GetField(Name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Control)
    End Function
End Module
