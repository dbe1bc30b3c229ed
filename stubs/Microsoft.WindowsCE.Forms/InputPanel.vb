''' <summary>
''' Stand-in for the handheld's soft keyboard (the device's InputPanel), which does not exist on a
''' desktop: it only keeps the Enabled state that the program sets and reads.
''' </summary>
Public Class InputPanel
    Private blnEnabled As Boolean

    Public Property Enabled() As Boolean
        Get
            Return blnEnabled
        End Get
        Set(ByVal Value As Boolean)
            blnEnabled = Value
        End Set
    End Property
End Class
