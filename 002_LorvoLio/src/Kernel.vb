Imports System.Xml

''' <summary>
''' The program's start and what every screen shares: its folder, its data document and its texts.
''' </summary>
Friend Module Kernel
  ''' <summary>
  ''' The program's folder, ending in a separator. The data document and exports are kept there.
  ''' </summary>
  Friend ReadOnly Path As String = IO.Path.GetDirectoryName( _
    Reflection.Assembly.GetExecutingAssembly().Location) & IO.Path.DirectorySeparatorChar
  Friend ReadOnly Strings As New Resource("Strings")

  ''' <summary>
  ''' Set by Exit before the main window closes, so that nothing is drawn during shutdown.
  ''' </summary>
  Friend Disposing As Boolean

  ''' <summary>
  ''' The root D of the data document.
  ''' </summary>
  Friend DatabaseElement As XmlElement

  Private Const DataFile As String = "Data.xml"

  ''' <summary>
  ''' Loads the data, runs the main window and writes the data back when it closes.
  ''' </summary>
  Friend Sub Main()
    Dim Document As New XmlDocument
    Document.Load(Path & DataFile)
    DatabaseElement = Document.DocumentElement

    Application.Run(New MainForm)

    Document.Save(Path & DataFile)
  End Sub

  ''' <summary>
  ''' Shows Form as a dialog and returns True when it was closed with OK.
  ''' </summary>
  Friend Function ShowForm(ByVal Form As Form) As Boolean
    ShowForm = Form.ShowDialog() = DialogResult.OK
    Form.Dispose()
  End Function
End Module
