Imports Microsoft.Win32

''' <summary>
''' Stand-in for the device Application Manager (CEAppMgr.exe), the desktop program that installs
''' packages onto a connected handheld; it is not rebuilt here. It prints the arguments it was
''' started with and appends the same line to CEAppMgr.log beside itself. Started with /register
''' alone, it does what the real program's setup does instead: it writes its own full path as the
''' default value of the App Paths key that CustomInstaller reads.
''' </summary>
Module CEAppMgr
    Sub Main(ByVal Args() As String)
        Dim strPath As String = Reflection.Assembly.GetExecutingAssembly().Location

        If Args.Length = 1 AndAlso Args(0) = "/register" Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion\App Paths\CEAppMgr.exe", "", strPath)
            Return
        End If

        Dim strLine As String = "CEAppMgr started with "
        If Args.Length = 0 Then
            strLine &= "no argument"
        Else
            strLine &= Args.Length & " argument(s): [" & String.Join("] [", Args) & "]"
        End If

        Console.WriteLine(strLine)
        IO.File.AppendAllText(IO.Path.ChangeExtension(strPath, "log"), strLine & Environment.NewLine)
    End Sub
End Module
