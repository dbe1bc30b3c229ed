''' <summary>
''' Shows a caption beside a one-column list view whose items carry one of two shared icons, and
''' signals Selected when an item is activated. Listeners then read SelectedItem for the chosen
''' text. The shared constructor loads the icon list once for all instances.
''' </summary>
Friend Class ListControl
    Inherits Control

    Friend Event Selected()
    Private WithEvents ListView As New ListView

    Private Shared IconList As New ImageList

    Private Label As New Label

    Shared Sub New()
        Dim rs As New Resource("icons")

        ' Icons are added in order, so the Group image is ImageIndex 0 and Category is 1; AddItem
        ' defaults to 0.
        IconList.ImageSize = New Size(16, 14)
        IconList.Images.Add(rs("Group"))
        IconList.Images.Add(rs("Category"))
        rs = Nothing
    End Sub

    Friend Sub New(ByVal Caption As String, ByVal Top As Integer, ByVal Height As Integer)
        With Label
            .TextAlign = ContentAlignment.TopRight
            .Location = New Point(0, 2)
            .Size = New Size(70, 16)
            .Text = Caption
        End With

        With ListView
            .View = View.Details
            ' One tap activates an item and so raises Selected.
            .Activation = ItemActivation.OneClick
            .FullRowSelect = True
            .HeaderStyle = ColumnHeaderStyle.None
            .Location = New Point(74, 0)
            .Size = New Size(150, Height)
            .SmallImageList = IconList
            ' A single column, two pixels narrower than the list, holds the caption text, and the
            ' header is hidden.
            .Columns.Add(Nothing, 148, HorizontalAlignment.Left)
        End With

        With Me
            .Location = New Point(8, Top)
            .Size = New Size(224, Height)
            .BackColor = Graphics.BackgroundColor
            With .Controls
                .Add(Label)
                .Add(ListView)
            End With
        End With
    End Sub

    Friend ReadOnly Property SelectedItem() As String
        Get
            With ListView
                If .SelectedIndices.Count > 0 Then
                    ' With nothing selected the getter falls through and returns Nothing.
                    Return .Items(.SelectedIndices(0)).Text
                End If
            End With
        End Get
    End Property

    Private Sub ListView_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.ItemActivate
        RaiseEvent Selected()
    End Sub

    Friend Sub AddItem(ByVal Caption As String, Optional ByVal ImageIndex As Integer = 0)
        Dim ListViewItem As New ListViewItem(Caption)
        ListViewItem.ImageIndex = ImageIndex
        ListView.Items.Add(ListViewItem)
    End Sub

End Class
