''' <summary>
''' Pairs a right-aligned caption with a combo box in one 224-pixel row, placed at x = 8 and the
''' given Top. Each selection change is passed on as the selected item's text through Selected.
''' Items are added as plain strings through AddItem.
''' </summary>
Friend Class ComboControl
    Inherits Control

    Friend Event Selected(ByVal Value As String)
    Private WithEvents ComboBox As New ComboBox
    Private Label As New Label

    Friend Sub New(ByVal Caption As String, ByVal Top As Integer)
        With Label
            .TextAlign = ContentAlignment.TopRight
            .Location = New Point(0, 2)
            .Size = New Size(70, 16)
            .Text = Caption
        End With

        With ComboBox
            .Location = New Point(74, 0)
            .Size = New Size(150, 20)
        End With

        With Me
            .Location = New Point(8, Top)
            .Size = New Size(224, 20)
            .BackColor = Graphics.BackgroundColor
            With .Controls
                .Add(Label)
                .Add(ComboBox)
            End With
        End With
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox.SelectedIndexChanged
        ' Raised for every index change, including changes made by code.
        RaiseEvent Selected(CStr(ComboBox.SelectedItem))
    End Sub

    Friend Sub AddItem(ByVal Caption As String)
        ComboBox.Items.Add(Caption)
    End Sub

End Class
