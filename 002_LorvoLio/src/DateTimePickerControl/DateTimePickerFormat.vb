' Lists two picker formats, Long as 0 and Short as 1.
Namespace DateTimePickerControl
    Public Enum DateTimePickerFormat
        [Long] = 0
        [Short] = 1
    End Enum
End Namespace
