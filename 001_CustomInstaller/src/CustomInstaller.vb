' Runs as an installer hook that starts the program registered under the App Paths key for
' CEAppMgr.exe once installation or uninstallation finishes. After install it passes that program
' the quoted path of ism.ini in this assembly's folder, and after uninstall it passes nothing.
' Both events share one registry lookup, which shows a message box if no registered path is found.
Imports System.Configuration.Install
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' RunInstaller(True) marks this class so install tools such as InstallUtil will run it.
''' </summary>
<RunInstaller(True)> _
Public Class CustomInstaller
    Inherits System.Configuration.Install.Installer

    Private components As System.ComponentModel.IContainer

    '// ----------------------------------------------------------------------------------------
    '// inherited
    '// ----------------------------------------------------------------------------------------
#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub 'InitializeComponent
    '// --------------------------------------------------------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub ' Dispose
#End Region

    '// ----------------------------------------------------------------------------------------
    '// constructor
    '// ----------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        'This call is required by the Designer.
        InitializeComponent()

        ' Add initialization code after the call to InitializeComponent
    End Sub 'New

    Private Sub CustomInstaller_AfterInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterInstall
        Dim iniPath As String
        ' The ini file is looked up next to the installer assembly, not in the process working
        ' directory.
        iniPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "ism.ini")
        RunAppManager(iniPath)
    End Sub

    Private Sub CustomInstaller_AfterUninstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterUninstall
        RunAppManager(Nothing)
    End Sub

    Private Sub RunAppManager(ByVal arg As String)
        Dim appPath As String
        ' The default value of an App Paths key holds the program's full path, and a missing key
        ' means nothing was registered.
        Dim appManager As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\App Paths\CEAppMgr.exe")
        If Not (appManager Is Nothing) Then
            appPath = CStr(appManager.GetValue(""))
            appManager.Close()
        End If
        ' appPath stays Nothing when the registry key is missing, which sends control to the
        ' message box.
        If Not (appPath Is Nothing) Then
            If arg Is Nothing Then
                Process.Start(appPath)
            Else
                ' The argument is wrapped in double quotes so a path with spaces arrives as one
                ' argument, e.g. C:\Program Files\App\ism.ini is sent as "C:\Program
                ' Files\App\ism.ini".
                Process.Start(appPath, String.Format("""{0}""", arg))
            End If
        Else
            MessageBox.Show("Could not find app manager")
        End If
    End Sub
End Class
