Imports System.IO
Imports LaserConverter
Imports LaserConverter.ViewModel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Installs the host stand-in in the folder the tests run in, as the README's start does
''' ("mono PCDLRN.exe /regserver", without MONO_IOMAP), with probe files, and opens the main
''' window once on the UI thread.
''' </summary>
Public Class HostFixture
    ''' <summary>
    ''' The same folder is passed to the registration below and compared with strProbefilesPath in
    ''' HostTests.
    ''' </summary>
    Public Shared ReadOnly Property ProbeFolder As String = Path.Combine(Environment.CurrentDirectory, "Probes")

    Public Sub New()
        Dim install As New ProcessStartInfo("mono", "PCDLRN.exe /regserver " & ProbeFolder) With {.UseShellExecute = False}
        install.EnvironmentVariables.Remove("MONO_IOMAP")
        ' The fixture waits for the process to exit before writing, because the probe files go
        ' into ProbeFolder, which the fixture never creates itself.
        Process.Start(install).WaitForExit()
        ' A probe file's first line is its tip for the stand-in: a C axis, a portable arm.
        File.WriteAllText(Path.Combine(ProbeFolder, "LASER.PRB"), "")
        File.WriteAllText(Path.Combine(ProbeFolder, "CAXIS.PRB"), "T1A0B0C0")
        File.WriteAllText(Path.Combine(ProbeFolder, "PORTABLE.PRB"), "TIP1")
        ' Form1's default instance belongs to the thread that uses it, so the window is shown
        ' through UiThread, like every test step.
        UiThread.Run(Sub() MainForm.Show())
    End Sub

    ''' <summary>The default instance the program and its Procedures module use.</summary>
    Friend Shared ReadOnly Property MainForm As Form1
        Get
            ' Restart replaces this default instance, so every call returns the current window,
            ' not the first one.
            Return Global.LaserConverter.My.MyProject.Forms.Form1
        End Get
    End Property
End Class

''' <summary>
''' Both test classes join this collection and share the one fixture, and the assembly attribute
''' keeps them from running in parallel.
''' </summary>
<CollectionDefinition("Host")>
Public Class HostCollection
    Implements ICollectionFixture(Of HostFixture)
End Class

<Collection("Host")>
Public Class StartTests
    Public Sub New(fixture As HostFixture)
    End Sub

    <Fact>
    Public Sub StartListsTheRegisteredVersionsAndSetsTheDefaults()
        UiThread.Run(
            Sub()
                Dim form = HostFixture.MainForm
                ' The versions are sorted before comparing, so the list order does not matter.
                Assert.Equal({"2014", "2018 R2"}, form.PCDVersionsCombobox.Items.Cast(Of String)().OrderBy(Function(s) s))
                Assert.Contains("Version 1.0.0", form.Text)
                Assert.True(form.Check7.Checked)
                Assert.True(ClippingParametersAuto)
                Assert.False(form.GroupBox1.Visible)
                Assert.True(form.RadioButton1.Checked)
                Assert.Equal(1, GlobalConversionType)
                Assert.Equal(3, form.ComboBox3.Items.Count)
                ' KeyToOpen(19) is KeyToRead(19) with "\PluginsLocation" appended.
                Assert.Equal(KeyToRead(19) & "\PluginsLocation", KeyToOpen(19))
            End Sub)
    End Sub

    <Fact>
    Public Sub ManualClippingShowsTheGroupAndFallsBackToDefaults()
        UiThread.Run(
            Sub()
                Dim form = HostFixture.MainForm
                ' The Finally block restores automatic clipping even when an assertion fails, so
                ' later tests on the shared window see the default.
                form.Check7.CheckState = CheckState.Unchecked
                Try
                    Assert.True(form.GroupBox1.Visible)
                    Assert.Equal(608, form.Height)
                    ' On leaving, "0" in TextBox1 becomes "2", "abc" in TextBox8 becomes "10", and
                    ' "4.5" in TextBox2 is kept and stored. Going back to automatic sets
                    ' VCSurfacePoints to 3 and the height from 608 to 434.
                    form.TextBox1.Text = "0"
                    Leave(form.TextBox1)
                    Assert.Equal("2", form.TextBox1.Text)
                    form.TextBox8.Text = "abc"
                    Leave(form.TextBox8)
                    Assert.Equal("10", form.TextBox8.Text)
                    form.TextBox2.Text = "4.5"
                    Leave(form.TextBox2)
                    Assert.Equal(4.5, VCSurfacePoints)
                Finally
                    form.Check7.CheckState = CheckState.Checked
                End Try
                Assert.Equal(434, form.Height)
                Assert.Equal(3, VCSurfacePoints)
            End Sub)
    End Sub

    ''' <summary>Raises the box's Leave event as moving the focus away does.</summary>
    Friend Shared Sub Leave(box As Control)
        ' OnLeave is protected, so reflection calls it to raise Leave without moving the real
        ' focus.
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub SettingsAreKeptBetweenStarts()
        ' The temp file is deleted so the first SettingsView starts from no file, giving index -1.
        ' The second instance reads what the first one's setters saved, with no explicit save
        ' call.
        Dim file = Path.GetTempFileName()
        IO.File.Delete(file)
        Dim first As New SettingsView(file)
        Assert.Equal(-1, first.SelectedPCDVersionIndex)
        first.SelectedPCDVersionIndex = 1
        first.SelectedPCDVersion = "2018 R2"
        first.CanEditComment = True
        Dim second As New SettingsView(file)
        Assert.Equal(1, second.SelectedPCDVersionIndex)
        Assert.Equal("2018 R2", second.SelectedPCDVersion)
        Assert.True(second.CanEditComment)
    End Sub
End Class
