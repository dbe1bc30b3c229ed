''' <summary>
''' One named set of the program's resources: its images are embedded as "set.name.png", and its
''' texts come from the resource file of the same name.
''' </summary>
Friend Class Resource
  Private strSet As String
  Private ResourceManager As Resources.ResourceManager

  Friend Sub New(ByVal [Set] As String)
    strSet = [Set]
    ResourceManager = New Resources.ResourceManager("LorvoLio." & [Set], GetType(Resource).Assembly)
  End Sub

  Default Friend ReadOnly Property Item(ByVal Name As String) As Image
    Get
      Return New Bitmap(GetType(Resource).Assembly.GetManifestResourceStream(strSet & "." & Name & ".png"))
    End Get
  End Property

  Friend Function Text(ByVal Name As String) As String
    Return ResourceManager.GetString(Name)
  End Function
End Class
