Namespace DateTimePickerControl
    ''' <summary>
    ''' The framework's date picker, with Format taken as this folder's DateTimePickerFormat.
    ''' </summary>
    Public Class DateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        Public Shadows WriteOnly Property Format() As DateTimePickerFormat
            Set(ByVal Value As DateTimePickerFormat)
                If Value = DateTimePickerFormat.Short Then
                    MyBase.Format = Windows.Forms.DateTimePickerFormat.Short
                Else
                    MyBase.Format = Windows.Forms.DateTimePickerFormat.Long
                End If
            End Set
        End Property
    End Class
End Namespace
