Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports QuickCommandsUpdate
Imports Xunit

' Each test opens the real frmEditor in a working folder of its own, where the Windows paths
' that the form names are plain file names, against a registry store of the test run's own.
Public Class FrmEditorTests
    Implements IDisposable

    Private Const WowKey As String = "SOFTWARE\Wow6432Node\Travelport\Smartpoint"
    Private Const NativeKey As String = "SOFTWARE\Travelport\Smartpoint"
    Private Const IniFile As String = "c:\fp\machine\dat32com.ini"
    Private Const ExeFile As String = "c:\fp\swdir\viewpoint.exe"

    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    Private ReadOnly workFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Shared Sub New()
        ' Mono reads MONO_REGISTRY_PATH once, at the first registry call.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
    End Sub

    Public Sub New()
        Directory.CreateDirectory(workFolder)
        Environment.CurrentDirectory = workFolder
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = startFolder
        Directory.Delete(workFolder, True)
    End Sub

    Private Shared Sub SetUp(wowVersion As String, nativeVersion As String, withExe As Boolean)
        If wowVersion IsNot Nothing Then Registry.LocalMachine.CreateSubKey(WowKey).SetValue("Version", wowVersion)
        If nativeVersion IsNot Nothing Then Registry.LocalMachine.CreateSubKey(NativeKey).SetValue("Version", nativeVersion)
        If withExe Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "viewpoint.exe"), ExeFile)
        File.WriteAllText(IniFile, String.Join(vbLf, "[DefaultConnection]", "DerivedFrom=Branch",
                                               "[Branch]", "Client Identifier=C7", "PrimaryIPCS=ipc-a", "SecondaryIPCS=ipc-b", ""))
    End Sub

    Private Shared Function Opened() As frmEditor
        Dim form As New frmEditor()
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub ApplicationStartsWithFrmEditor()
        Dim app = QuickCommandsUpdate.My.MyProject.Application
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        app.GetType().GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Assert.IsType(Of frmEditor)(app.GetType().GetProperty("MainForm", flags).GetValue(app))
    End Sub

    <Fact>
    Public Sub DoubleClickOnPrivateFunctionShowsConfiguration()
        SetUp("7.3.1", Nothing, True)
        Using form = Opened()
            Assert.True(form.bConfiguration.Top >= form.ClientSize.Height)
            Assert.True(form.ClientRectangle.Contains(form.btnOK.Bounds))

            GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
                .Invoke(form.lblPrivateFunction, New Object() {EventArgs.Empty})

            Assert.Equal(New Size(390, 641), form.ClientSize)
            Assert.True(form.ClientRectangle.Contains(form.bConfiguration.Bounds))
            Assert.True(form.ClientRectangle.Contains(form.btnOK.Bounds))
        End Using
    End Sub

    <Fact>
    Public Sub LoadShowsBothVersionsAndTheNamedSection()
        SetUp("7.3.1", Nothing, True)
        Using form = Opened()
            Assert.EndsWith(": 7.3.1", form.lblSmartpointVersion.Text)
            Assert.EndsWith(": 4.2.0", form.lblViewpointVersion.Text)
            Assert.Equal("Branch", form.txtOriginateConnectionName.Text)
            Assert.Equal("C7", form.txtClientIdentifier.Text)
            Assert.Equal("ipc-a", form.txtPrimaryIPC.Text)
            Assert.Equal("ipc-b", form.txtSecondaryIPC.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LoadFallsBackToTheNativeKeyThenToNotInstalled()
        SetUp(Nothing, "6.0", False)
        Using form = Opened()
            Assert.EndsWith(": 6.0", form.lblSmartpointVersion.Text)
        End Using

        Registry.LocalMachine.DeleteSubKeyTree(NativeKey)
        Using form = Opened()
            Assert.EndsWith(": Not installed", form.lblSmartpointVersion.Text)
            Assert.EndsWith(": Not installed", form.lblViewpointVersion.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LoadShowsNoViewpointVersionWhenTheExeHasNone()
        SetUp("7.3.1", Nothing, False)
        File.WriteAllText(ExeFile, "no version resource")
        Using form = Opened()
            Assert.Equal("C7", form.txtClientIdentifier.Text)
            Assert.Equal("Viewpoint Version  : ", form.lblViewpointVersion.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OkOnAReadOnlyIniFileSaysSoAndKeepsTheFormOpen()
        SetUp("7.3.1", Nothing, True)
        File.SetAttributes(IniFile, FileAttributes.ReadOnly)
        Dim before = File.ReadAllText(IniFile)
        Dim messages = 0
        Using form = Opened(), closer As New Timer() With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        For Each message In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                            messages += 1
                                            message.Close()
                                        Next
                                    End Sub
            closer.Start()
            form.txtClientIdentifier.Text = "R9"
            form.btnOK.PerformClick()

            Assert.Equal(1, messages)
            Assert.True(form.Visible)
            Assert.Equal("R9", form.txtClientIdentifier.Text)
        End Using
        Assert.Equal(before, File.ReadAllText(IniFile))
    End Sub

    <Fact>
    Public Sub OkWritesBothSectionsWithTheTypedAndFixedValues()
        SetUp("7.3.1", Nothing, True)
        Using form = Opened()
            form.txtOriginateConnectionName.Text = "Remote"
            form.txtClientIdentifier.Text = "R9"
            form.txtPrimaryIPC.Text = "ipc-x"
            form.txtSecondaryIPC.Text = "ipc-y"
            form.btnOK.PerformClick()
            ' OK's Application.Exit leaves a quit message that would end the next test's message box.
            Application.DoEvents()

            For Each section In {"DefaultConnection", "Remote"}
                Assert.Equal("R9", form.GetINI(section, "Client Identifier", "", IniFile))
                Assert.Equal("ipc-x", form.GetINI(section, "PrimaryIPCS", "", IniFile))
                Assert.Equal("ipc-y", form.GetINI(section, "SecondaryIPCS", "", IniFile))
                Assert.Equal("HCM", form.GetINI(section, "type", "", IniFile))
                Assert.Equal("TerminalCharacterMapInHCM.txt", form.GetINI(section, "TerminalCharacterMapIn", "", IniFile))
                Assert.Equal("1", form.GetINI(section, "ForceDownload", "", IniFile))
            Next
            Assert.Equal("Remote", form.GetINI("DefaultConnection", "DerivedFrom", "", IniFile))
            Assert.Equal("", form.GetINI("Remote", "DerivedFrom", "x", IniFile))
            Assert.Equal("C7", form.GetINI("Branch", "Client Identifier", "", IniFile))
        End Using
    End Sub

    <Fact>
    Public Sub GetIniReturnsTheDefaultForAMissingKey()
        SetUp(Nothing, Nothing, False)
        Using form As New frmEditor()
            Assert.Equal("fallback", form.GetINI("Branch", "ConfigServerName", "fallback", IniFile))
            Assert.Equal("fallback", form.GetINI("Branch", "ConfigServerName", "fallback", "missing.ini"))
        End Using
    End Sub
End Class
