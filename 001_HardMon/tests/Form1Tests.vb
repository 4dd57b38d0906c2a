' Tests that drive the real Form1 from start to close, each on a private UI thread.
' WithStartedForm waits until linkapi no longer shows its placeholder text and then runs the
' test's checks on that thread. After arms a timer before a call that blocks in a modal loop, so
' code can still act while the dialog is open. Raise and a direct reflection call reach non-public
' handlers and SaveTreeToText. Rows are found through their SensorNode tags. Tests that touch
' saved settings or files beside the program reset the settings to empty and delete the files
' afterwards.
Imports System.Reflection
Imports Aga.Controls.Tree
Imports HardMon.Form1
Imports Xunit

Public Class Form1Tests

    ''' <summary>
    ''' Starts Form1 on its own UI thread as MyApplication does, runs check there once the tree and
    ''' the web links are in, then closes the window.
    ''' </summary>
    Private Shared Sub WithStartedForm(check As Action(Of Form1))
        ' An exception thrown inside the Tick handler would not reach xUnit, so it is kept here
        ' and rethrown on the test thread once the UI thread has ended.
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Dim form As New Form1()
                                 ' This timer polls every 200 ms for the form to be ready, using
                                 ' the message loop that Application.Run starts below.
                                 Dim started As New Windows.Forms.Timer With {.Interval = 200}
                                 Dim ticks As Integer = 0
                                 AddHandler started.Tick, Sub()
                                                              ticks += 1
                                                              ' Waits while linkapi still reads "url", but only
                                                              ' for up to 150 ticks (150 × 200 ms, about 30 s);
                                                              ' after that the checks run against a form that is
                                                              ' not ready.
                                                              If form.linkapi.Text = "url" AndAlso ticks < 150 Then Return
                                                              ' The timer is stopped before the checks run, so a
                                                              ' check that pumps messages through a modal dialog
                                                              ' or DoEvents cannot enter this handler a second
                                                              ' time.
                                                              started.Stop()
                                                              Try
                                                                  check(form)
                                                              Catch ex As Exception
                                                                  failure = ex
                                                              End Try
                                                              ' Closing the form ends Application.Run, which lets
                                                              ' the thread finish and Join return.
                                                              form.Close()
                                                          End Sub
                                 started.Start()
                                 Application.Run(form)
                             End Sub)
        ' WinForms controls and common dialogs such as the Font dialog need a single-threaded
        ' apartment, and it must be set before Start.
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ' The 60 s bound covers the 30 s readiness limit plus the checks, so a form that hangs
        ' fails this assert instead of stalling the test run.
        Assert.True(ui.Join(60000), "Form1 did not close")
        If failure IsNot Nothing Then Throw New Xunit.Sdk.XunitException(failure.ToString())
    End Sub

    ''' <summary>Runs check after the given time, on the UI thread, also while a dialog is open.</summary>
    Private Shared Sub After(milliseconds As Integer, check As Action)
        ' The caller's next call usually blocks in a modal loop, and this timer's Tick still
        ' arrives through that nested loop on the same thread, so After must be called before the
        ' blocking call.
        Dim later As New Windows.Forms.Timer With {.Interval = milliseconds}
        AddHandler later.Tick, Sub()
                                   ' Stopping first makes check run exactly once.
                                   later.Stop()
                                   check()
                               End Sub
        later.Start()
    End Sub

    Private Shared Sub Raise(control As Control, handlerName As String)
        ' Invokes the protected On-prefixed handler by name, as the user's action would. A name
        ' that does not exist gives Nothing from GetMethod, and the Invoke then fails.
        control.GetType().GetMethod(handlerName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared Function Row(parent As TreeNodeAdv, name As String) As TreeNodeAdv
        ' First throws when no child has that name, and CType throws if any child's Tag is not a
        ' SensorNode.
        Return parent.Children.First(Function(child) CType(child.Tag, SensorNode).Name = name)
    End Function

    ''' <summary>The first CPU's Clocks category row, under machine and mainboard.</summary>
    Private Shared Function ClocksRow(form As Form1) As TreeNodeAdv
        Dim board As TreeNodeAdv = Row(form.TreeViewAdv1.Root.Children(0), "Mainboard")
        ' The CPU is picked by reference equality with IconChange.CpuIcon, not by name, so the
        ' tree must hold the same Image objects the module fields hold.
        Dim cpu As TreeNodeAdv = board.Children.First(Function(child) CType(child.Tag, SensorNode).Icon Is IconChange.CpuIcon)
        Return Row(cpu, "Clocks")
    End Function

    <Fact>
    Public Sub StartShowsMachineExpandedWithMainboardAndSensorValues()
        WithStartedForm(Sub(form)
                            Assert.True(form.Visible)
                            Assert.Equal("HardMon 2.5 (" & Environment.MachineName & ")", form.Text)
                            ' By the time the checks run, the loading window has already been
                            ' closed.
                            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(open) TypeOf open Is frmFlash)
                            Dim machine As TreeNodeAdv = form.TreeViewAdv1.Root.Children(0)
                            Assert.Equal(Environment.MachineName, CType(machine.Tag, SensorNode).Name)
                            Assert.True(machine.IsExpanded)
                            Dim clocks As TreeNodeAdv = ClocksRow(form)
                            ' NodeControls(0) is the icon column: a category row shows its
                            ' category icon and, as checked below, a sensor row shows none.
                            Assert.Same(IconChange.sclock, form.TreeViewAdv1.NodeControls(0).GetValue(clocks))
                            Dim sensor As TreeNodeAdv = clocks.Children(0)
                            ' NodeControls(2) shows the sensor's reading, which must equal the
                            ' Value of its SensorNode.
                            Dim shown As Object = form.TreeViewAdv1.NodeControls(2).GetValue(sensor)
                            Assert.EndsWith(" MHz", CStr(shown))
                            Assert.Equal(CType(sensor.Tag, SensorNode).Value, shown)
                            Assert.Null(form.TreeViewAdv1.NodeControls(0).GetValue(sensor))
                        End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickOnSensorRowOpensMonitorThatReceivesReadings()
        WithStartedForm(Sub(form)
                            Dim clocks As TreeNodeAdv = ClocksRow(form)
                            form.TreeViewAdv1.SelectedNode = clocks
                            ' A double-click on a category row must not open a monitor; only
                            ' sensor rows do.
                            Raise(form.TreeViewAdv1, "OnDoubleClick")
                            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(open) TypeOf open Is frmMonitor)

                            Dim sensor As TreeNodeAdv = clocks.Children(0)
                            Dim title As String = Nothing
                            Dim reading As String = Nothing
                            ' The asserts after the next Raise read title and reading, so they
                            ' rely on that call returning only after this code has closed the
                            ' monitor. The 2500 ms gives the monitor's timer time to write a
                            ' reading.
                            After(2500, Sub()
                                            Dim monitor As frmMonitor = Application.OpenForms.OfType(Of frmMonitor)().Single()
                                            title = monitor.Text
                                            reading = monitor.lbvalue.Text
                                            monitor.Close()
                                        End Sub)
                            form.TreeViewAdv1.SelectedNode = sensor
                            Raise(form.TreeViewAdv1, "OnDoubleClick")
                            Assert.Equal("Monitor: Clocks - " & CType(sensor.Tag, SensorNode).Name, title)
                            Assert.EndsWith(" MHz", reading)
                        End Sub)
    End Sub

    <Fact>
    Public Sub AboutOpensAboutDialogThatAClickOnTheWindowClosesAndLicenseShipsBesideTheProgram()
        WithStartedForm(Sub(form)
                            Dim shown As frmAbout = Nothing
                            After(1000, Sub()
                                            shown = Application.OpenForms.OfType(Of frmAbout)().Single()
                                            ' A click on Form1 while the About dialog is open must
                                            ' close it, which is what lets PerformClick return.
                                            Raise(form, "OnClick")
                                        End Sub)
                            form.AboutToolStripMenuItem1.PerformClick()
                            Assert.NotNull(shown)
                            Assert.False(shown.Visible)
                        End Sub)
        ' CodeBase is a URI, and LocalPath turns it into a file path, so License.txt must be
        ' copied into the program's output folder.
        Dim programFolder As String = Path.GetDirectoryName(New Uri(GetType(Form1).Assembly.CodeBase).LocalPath)
        Assert.Contains("HardMon 2.5", File.ReadAllText(Path.Combine(programFolder, "License.txt")))
    End Sub

    <Fact>
    Public Sub SavedOnTopAndGridLinesAreRestoredOnTheShownMenuItems()
        ' The settings are saved before the form starts, so Form1 picks them up when it loads.
        HardMon.My.MySettings.Default.ontop = "Yes"
        HardMon.My.MySettings.Default.gridstyle = "Vertical"
        HardMon.My.MySettings.Default.Save()
        Try
            WithStartedForm(Sub(form)
                                Assert.True(form.TopMost)
                                Assert.True(form.SetOnTopToolStripMenuItem1.Checked)
                                Assert.True(form.VerticalToolStripMenuItem1.Checked)
                                Assert.False(form.BothToolStripMenuItem1.Checked)
                                Assert.Equal(GridLineStyle.Vertical, form.TreeViewAdv1.GridLineStyle)
                                form.SetOnTopToolStripMenuItem1.PerformClick()
                                Assert.False(form.TopMost)
                                ' Turning On Top off stores an empty string, not "No".
                                Assert.Equal("", HardMon.My.MySettings.Default.ontop)
                            End Sub)
        Finally
            ' These reset to empty, not to the values that were there before the test.
            HardMon.My.MySettings.Default.ontop = ""
            HardMon.My.MySettings.Default.gridstyle = ""
            HardMon.My.MySettings.Default.Save()
        End Try
    End Sub

    <Fact>
    Public Sub SaveWritesTheIndentedTreeWithValuesAndMax()
        Dim saved As String = Path.GetTempFileName()
        Try
            WithStartedForm(Sub(form)
                                ' SaveTreeToText is non-public and takes the target path as its
                                ' only argument.
                                GetType(Form1).GetMethod("SaveTreeToText", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {saved})
                                Dim lines As String() = File.ReadAllLines(saved)
                                Assert.Equal(Environment.MachineName, lines(0))
                                Assert.Equal("    " & CType(form.TreeViewAdv1.Root.Children(0).Children(0).Tag, SensorNode).Name, lines(1))
                                ' The layout adds 4 spaces per depth level: machine 0, mainboard
                                ' 4, CPU 8, categories 12, sensors 16.
                                Assert.Contains(New String(" "c, 12) & "└─ Clocks", lines)
                                Dim sensor As SensorNode = CType(ClocksRow(form).Children(0).Tag, SensorNode)
                                ' For example, a sensor named "Core #1" gives 16 + 3 + 7 = 26
                                ' characters, padded to 40, followed by the value padded to 12 and
                                ' then "Max: ".
                                Assert.Contains((New String(" "c, 16) & "├─ " & sensor.Name).PadRight(40) & sensor.Value.PadRight(12) & "Max: " & sensor.Max, lines)
                            End Sub)
        Finally
            File.Delete(saved)
        End Try
    End Sub

    <Fact>
    Public Sub FontChosenInTheDialogIsUsedByTheTreeAndReported()
        WithStartedForm(Sub(form)
                            Dim family As String = Nothing
                            After(1000, Sub()
                                            ' The Font dialog is found by its title. Its list
                                            ' boxes are told apart by content: sizes holds "14",
                                            ' and families is the remaining list without "Bold".
                                            Dim dialog As Form = Application.OpenForms.Cast(Of Form)().Single(Function(open) open.Text = "Font")
                                            Dim lists As List(Of ListBox) = dialog.Controls.OfType(Of ListBox)().ToList()
                                            Dim sizes As ListBox = lists.Single(Function(list) list.Items.Contains("14"))
                                            Dim families As ListBox = lists.Single(Function(list) list IsNot sizes AndAlso Not list.Items.Contains("Bold"))
                                            ' Choosing an index other than the current one makes
                                            ' sure the family really changes, so the assert on
                                            ' Name proves the new font was applied.
                                            families.SelectedIndex = If(families.SelectedIndex = 0, 1, 0)
                                            family = CStr(families.SelectedItem)
                                            sizes.SelectedItem = "14"
                                            dialog.Controls.OfType(Of Button)().Single(Function(button) button.Text = "OK").PerformClick()
                                        End Sub)
                            form.FontToolStripMenuItem1.PerformClick()
                            Assert.Equal(family, form.TreeViewAdv1.Font.Name)
                            Assert.Equal(14.0F, form.TreeViewAdv1.Font.Size)
                            ' Every text column must share the tree's own Font instance, not a
                            ' copy.
                            Assert.All(form.TreeViewAdv1.NodeControls.OfType(Of NodeControls.NodeTextBox)(), Sub(text) Assert.Same(form.TreeViewAdv1.Font, text.Font))
                            Assert.Equal("Font Changed to " & family & " 14", form.lbstatus1.Text)
                        End Sub)
    End Sub

    <Fact>
    Public Sub RefreshRebuildsTheTreeWithNewRowsAndReportsTheTime()
        Dim url As String = Nothing
        WithStartedForm(Sub(form)
                            Dim machine As TreeNodeAdv = form.TreeViewAdv1.Root.Children(0)
                            Dim sensor As Object = ClocksRow(form).Children(0).Tag
                            url = form.webServerUrl
                            ' Clearing the URL lets the loop below notice when the rebuilt monitor
                            ' publishes its own address.
                            form.webServerUrl = Nothing
                            form.RefreshToolStripMenuItem1.PerformClick()
                            ' New Tag objects show the rows were rebuilt, not just updated.
                            Assert.NotSame(machine.Tag, form.TreeViewAdv1.Root.Children(0).Tag)
                            Dim rebuilt As TreeNodeAdv = ClocksRow(form).Children(0)
                            Assert.NotSame(sensor, rebuilt.Tag)
                            Assert.EndsWith(" MHz", CType(rebuilt.Tag, SensorNode).Value)
                            Assert.Matches("^Monitoring Data refreshed at \d\d:\d\d:\d\d$", form.lbstatus1.Text)
                            ' the new monitor serves the API in its turn
                            Dim deadline As Date = Now.AddSeconds(10)
                            While form.webServerUrl Is Nothing AndAlso Now < deadline
                                ' DoEvents keeps this UI thread pumping messages, so the form can
                                ' publish the new URL while the loop waits up to 10 s.
                                Application.DoEvents()
                                Thread.Sleep(50)
                            End While
                            Assert.Contains("""groups""", New Net.WebClient().DownloadString(form.webServerUrl & "api"))
                        End Sub)
        ' once the window has closed, no monitor from before the refresh still serves
        Assert.Throws(Of Net.WebException)(Function() New Net.WebClient().DownloadString(url))
    End Sub

    <Fact>
    Public Sub ExitRemovesTheTemporaryFilesAndStopsTheWebServer()
        ' Both files are written beside the program, and the asserts after the form closes expect
        ' Exit to have deleted them.
        Dim report As String = Path.Combine(Application.StartupPath, "temp.h")
        Dim debugJson As String = Path.Combine(Application.StartupPath, "hardmon_debug.json")
        Dim url As String = Nothing
        WithStartedForm(Sub(form)
                            File.WriteAllText(report, "<table></table>")
                            File.WriteAllText(debugJson, "[]")
                            url = form.webServerUrl
                            ' Checking that the server answers before Exit makes the later
                            ' WebException proof that Exit stopped it.
                            Assert.Contains("""groups""", New Net.WebClient().DownloadString(url & "api"))
                            form.ExitToolStripMenuItem1.PerformClick()
                        End Sub)
        Assert.False(File.Exists(report))
        Assert.False(File.Exists(debugJson))
        Assert.Throws(Of Net.WebException)(Function() New Net.WebClient().DownloadString(url))
    End Sub
End Class
