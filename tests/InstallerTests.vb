Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' CustomInstaller, raised as installutil raises it, against the stand-in Application Manager
''' built beside the tests, which logs the arguments it gets to CEAppMgr.log.
''' </summary>
Public Class InstallerTests
    Private Const Key As String = "Software\Microsoft\Windows\CurrentVersion\App Paths\CEAppMgr.exe"
    Private Shared Folder As String = Path.GetDirectoryName(GetType(CustomInstaller.CustomInstaller).Assembly.Location)
    Private Shared Log As String = Path.Combine(Folder, "CEAppMgr.log")

    ''' <summary>
    ''' Registers the stand-in, runs Action on a new installer and returns what the stand-in logged.
    ''' </summary>
    Private Shared Function Logged(ByVal Action As Action(Of CustomInstaller.CustomInstaller)) As String
        Registry.LocalMachine.CreateSubKey(Key).SetValue("", Path.Combine(Folder, "CEAppMgr.exe"))
        File.Delete(Log)
        Using Installer As New CustomInstaller.CustomInstaller
            Action(Installer)
        End Using

        Dim Waited As Stopwatch = Stopwatch.StartNew()
        Do Until File.Exists(Log) OrElse Waited.Elapsed.TotalSeconds > 30
            Threading.Thread.Sleep(100)
        Loop
        Return File.ReadAllText(Log).Trim()
    End Function

    <Fact>
    Public Sub AfterInstallTheManagerGetsTheSetupFileBesideTheAssembly()
        Assert.Equal("CEAppMgr started with 1 argument(s): [" & Path.Combine(Folder, "ism.ini") & "]", _
            Logged(Sub(Installer) Raise(Installer, "OnAfterInstall", New Hashtable)))
    End Sub

    <Fact>
    Public Sub AfterUninstallTheManagerGetsNoArgument()
        Assert.Equal("CEAppMgr started with no argument", _
            Logged(Sub(Installer) Raise(Installer, "OnAfterUninstall", New Hashtable)))
    End Sub

    <Fact>
    Public Sub WithoutTheKeyTheUserIsTold()
        Registry.LocalMachine.DeleteSubKeyTree(Key, False)
        Using Installer As New CustomInstaller.CustomInstaller
            Assert.Equal("Could not find app manager", _
                MessageShownBy(Sub() Raise(Installer, "OnAfterInstall", New Hashtable)))
        End Using
    End Sub
End Class
