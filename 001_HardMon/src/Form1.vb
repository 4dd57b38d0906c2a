' Shows live hardware sensor readings in a multi-column tree and refreshes them about once a
' second. Form1_Load sets up the tree while the form stays invisible, and LoadDataAndShowForm then
' builds the node tree on a background thread. The form appears only after that thread's final
' Invoke adds the nodes, starts the web server and timer, and applies the saved settings. On each
' timer tick the timer stops and a worker thread reads fresh values into a dictionary keyed by the
' same five-part path that BuildInitialTree stored in nodeIndex. UpdateUIWithSensorValues then
' copies those values into the matching nodes on the UI thread and restarts the timer, so only one
' update cycle runs at a time. Menus save grid style and on-top state to My.Settings, export the
' tree as text, rebuild everything, or show the monitor's web page in an embedded browser.
Imports Aga.Controls.Tree
Imports Aga.Controls.Tree.NodeControls
Imports System.Threading
Imports System.IO
Imports HardMonLib

Public Class Form1

    ' Data class to store in dictionary for thread safety
    Private Class SensorData
        ''' <summary>
        ''' Filled on the update thread and read on the UI thread only after Invoke hands the whole
        ''' dictionary over. The strings are kept exactly as the sensor gives them.
        ''' </summary>
        Public Value As String
        Public Max As String
    End Class

    ''' <summary>
    ''' The NodeTextBox and NodeIcon controls set up in Form1_Load bind to these properties by their
    ''' DataPropertyName strings ("Name", "Value", "Max", "Icon"). Renaming a property breaks that
    ''' binding.
    ''' </summary>
    Public Class SensorNode
        Inherits Node

        Public Property Name As String
        Public Property Value As String
        Public Property Max As String
        Public Property Icon As Image
        Public Property IsCategory As Boolean
        Public Property IsHidden As Boolean = False

        Public Sub New(nodeName As String)
            MyBase.New()
            Me.Name = nodeName
            Me.Value = ""
            Me.Max = ""
            Me.Icon = Nothing
            Me.IsCategory = False
            Me.IsHidden = False
            ' Tag holds the node itself, so code that casts a Tag to SensorNode gets this object
            ' back, as IconControl_ValueNeeded and TreeViewAdv1_DoubleClick do.
            Me.Tag = Me
        End Sub
    End Class

    ''' <summary>
    ''' Backing model for TreeViewAdv1. It is changed only on the UI thread, either inside Invoke or
    ''' from event handlers.
    ''' </summary>
    Private model As TreeModel
    ''' <summary>
    ''' Declared WithEvents so OnWebServerStarted is handled. Assigning a new Hardware in
    ''' ReloadAllTreeData moves that handler to the new instance.
    ''' </summary>
    Private WithEvents hardwareMonitor As Hardware
    ''' <summary>
    ''' Maps "hardware\child\subchild\category\sensor" to the SensorNode that shows that sensor.
    ''' BuildInitialTree fills it, UpdateUIWithSensorValues reads it by key, and the double-click
    ''' handler searches it by value. If two sensors share a path, the later node replaces the
    ''' earlier one here.
    ''' </summary>
    Private nodeIndex As Dictionary(Of String, SensorNode) = New Dictionary(Of String, SensorNode)()
    ''' <summary>
    ''' Holds every worker thread the form starts. A non-empty list tells Form1_Load that setup
    ''' already ran, and FormClosing walks it to abort whatever is still alive.
    ''' </summary>
    Private threadList As List(Of Thread) = New List(Of Thread)()
    ''' <summary>
    ''' Set in OnStarted from the URL the monitor reports. The Integer port is stored as text by
    ''' implicit conversion, so 8080 becomes "8080".
    ''' </summary>
    Public webServerPort As String
    Public webServerUrl As String

    ''' <summary>
    ''' Writes a battery report to temp.h in the startup folder by running powercfg through an
    ''' elevated cmd, and waits for the process to end. A leftover report is deleted first; if that
    ''' delete fails, the method returns without running powercfg. Any start failure, including a
    ''' declined elevation prompt, is swallowed. From ReloadAllTreeData this wait happens on the UI
    ''' thread.
    ''' </summary>
    Sub CreateBatteryReport()
        Dim reportPath As String = Path.Combine(Application.StartupPath, "temp.h")

        ' Jika file lama masih ada, hapus dulu
        If File.Exists(reportPath) Then
            Try
                File.Delete(reportPath)
            Catch ex As Exception
                Return
            End Try
        End If

        Try
            Dim psi As New ProcessStartInfo()
            ' Gunakan cmd.exe/powercfg untuk menyimpan laporan baterai ke folder aplikasi
            psi.FileName = "C:\Windows\Sysnative\cmd.exe"
            ' Quoting the output path keeps a startup folder that contains spaces as a single
            ' argument to powercfg.
            psi.Arguments = "/c powercfg /batteryreport /output """ & reportPath & """"
            ' The runas verb only requests elevation when shell execution is on. Hidden is passed
            ' to the shell as the show hint.
            psi.UseShellExecute = True
            psi.Verb = "runas" ' Tetap jalankan sebagai administrator
            psi.WindowStyle = ProcessWindowStyle.Hidden

            ' Waiting means the report file exists, or has failed to appear, before the caller
            ' goes on to build the tree.
            Dim proc As Process = Process.Start(psi)
            proc.WaitForExit()

        Catch ex As Exception

        End Try

    End Sub


    Private Sub Form1_Click(sender As Object, e As EventArgs) Handles Me.Click
        frmAbout.Close()
    End Sub

    ''' <summary>
    ''' Teardown order matters. The timer stops first so no tick starts another update thread, then
    ''' live workers are aborted, then the monitor those workers read is disposed, and last the two
    ''' temporary files in the startup folder are removed. Each step catches its own errors so one
    ''' failure does not skip the rest.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stop the update timer immediately
        If updateTimer IsNot Nothing Then
            updateTimer.Stop()
            updateTimer.Dispose()
        End If

        ' Abort any running threads
        For Each worker In threadList
            If worker IsNot Nothing AndAlso worker.IsAlive Then
                Try
                    worker.Abort()
                Catch ex As Exception
                    'Ignore
                End Try
            End If
        Next

        ' Dispose hardware monitor
        If hardwareMonitor IsNot Nothing Then
            Try
                hardwareMonitor.Dispose()
            Catch ex As Exception
                ' Ignore disposal errors
            End Try
        End If

        ' Hapus file hardmon_debug.json di folder aplikasi
        Dim jsonPath As String = Path.Combine(Application.StartupPath, "hardmon_debug.json")
        If File.Exists(jsonPath) Then
            Try
                File.Delete(jsonPath)
            Catch ex As Exception
                ' Abaikan error saat penghapusan file sementara
            End Try
        End If

        ' Hapus file temp.h di folder aplikasi
        Dim tempPath As String = Path.Combine(Application.StartupPath, "temp.h")
        If File.Exists(tempPath) Then
            Try
                File.Delete(tempPath)
            Catch ex As Exception
                ' Abaikan error saat penghapusan file sementara
            End Try
        End If
    End Sub

    ''' <summary>
    ''' This is the UI-thread half of start-up. It sets up columns and node controls, attaches the
    ''' model, shows the flash form, and hands the slow hardware work to LoadDataAndShowForm on a
    ''' background thread. Opacity 0 and no taskbar entry keep the window hidden until that thread
    ''' reveals it.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono raises Load again when the hidden form is shown; the tree is set up only once.
        If threadList.Count > 0 Then Return

        Me.Visible = False

        ' Default Icon System
        IconChange.defaulticonset()

        ' Prevent form from appearing in taskbar initially
        Me.ShowInTaskbar = False

        ' Hide the form initially
        Me.Opacity = 0

        ' Use favicon.ico as the application icon
        Me.Icon = My.Resources.favicon
        ' ToolStripButton4_Click rebuilds this same title, and WebBrowser1_DocumentCompleted
        ' replaces the machine name with the web link, so keep the three in step.
        Me.Text = "HardMon 2.5 (" & System.Environment.MachineName & ")"

        ' Setup TreeViewAdv
        TreeViewAdv1.UseColumns = True
        ' The node controls below attach to Columns(0), (1) and (2) by index, so this add order
        ' fixes which data goes in which column.
        TreeViewAdv1.Columns.Add(New TreeColumn("Sensor", 300))
        TreeViewAdv1.Columns.Add(New TreeColumn("Value", 100))
        TreeViewAdv1.Columns.Add(New TreeColumn("Max", 100))

        ' Setup node controls
        Dim iconControl As New NodeIcon
        iconControl.ParentColumn = TreeViewAdv1.Columns(0)
        iconControl.LeftMargin = 1
        iconControl.DataPropertyName = "Icon"
        AddHandler iconControl.ValueNeeded, AddressOf IconControl_ValueNeeded
        TreeViewAdv1.NodeControls.Add(iconControl)

        ' With EditEnabled off, none of the three text columns can be edited; the update cycle
        ' rewrites Value and Max every second anyway.
        TreeViewAdv1.NodeControls.Add(New NodeTextBox With {.ParentColumn = TreeViewAdv1.Columns(0), .DataPropertyName = "Name", .EditEnabled = False, .LeftMargin = 3})
        TreeViewAdv1.NodeControls.Add(New NodeTextBox With {.ParentColumn = TreeViewAdv1.Columns(1), .DataPropertyName = "Value", .EditEnabled = False})
        TreeViewAdv1.NodeControls.Add(New NodeTextBox With {.ParentColumn = TreeViewAdv1.Columns(2), .DataPropertyName = "Max", .EditEnabled = False})

        ' Create model for TreeViewAdv
        model = New TreeModel()
        ' The model starts empty. LoadDataAndShowForm adds the built nodes to it later through
        ' Invoke.
        TreeViewAdv1.Model = model

        ' Show form loading animation immediately
        ShowFlashLoading()

        ' Start main loading thread
        Dim mainThread As New Thread(AddressOf LoadDataAndShowForm)
        ' A background thread does not keep the process alive, so closing the app while loading is
        ' still running will not hang.
        mainThread.IsBackground = True
        ' Adding the thread here also trips the threadList.Count guard at the top of this handler.
        threadList.Add(mainThread)
        mainThread.Start()

    End Sub

    ''' <summary>
    ''' Hands back the stored Icon only for category rows. Hardware rows, sensor rows and a Tag of
    ''' Nothing all yield Nothing from this handler.
    ''' </summary>
    Private Sub IconControl_ValueNeeded(sender As Object, e As NodeControlValueEventArgs)
        Dim nodeData As SensorNode = CType(e.Node.Tag, SensorNode)
        If nodeData IsNot Nothing AndAlso nodeData.IsCategory Then
            e.Value = nodeData.Icon
        Else
            e.Value = Nothing
        End If
    End Sub

    Private Sub ShowFlashLoading()
        frmFlash.Show()
    End Sub

    ''' <summary>
    ''' This is the background half of start-up. The Hardware object is created inside a synchronous
    ''' Invoke, so it is built on the UI thread. The battery report and tree build run here, off the
    ''' UI thread. The final Invoke adds the nodes, starts the web server and the timer, closes the
    ''' flash form, applies settings and shows the window.
    ''' </summary>
    Private Sub LoadDataAndShowForm()
        ' Give the UI time to show the flash form
        Thread.Sleep(500)

        ' Lakukan semua pekerjaan berat di thread ini
        Invoke(New MethodInvoker(Sub()
                                     ' Double buffering together with AllPaintingInWmPaint reduces
                                     ' flicker from the once-a-second Invalidate calls.
                                     SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
                                     UpdateStyles()
                                     hardwareMonitor = New Hardware()
                                 End Sub))

        ' Invoke returns only after its delegate finishes, so hardwareMonitor is already assigned
        ' when this line reads it.
        If hardwareMonitor.HasBattery Then
            CreateBatteryReport()
        End If

        ' BuildInitialTree only creates detached nodes and fills nodeIndex. Nothing reads the
        ' index concurrently because the timer has not started yet, and the nodes reach the model
        ' only in the next Invoke.
        Dim InitialNodes = BuildInitialTree()

        ' Update UI with initial tree
        Invoke(New MethodInvoker(Sub()
                                     ' Tambahkan data ke treeview
                                     For Each item In InitialNodes
                                         model.Nodes.Add(item)
                                     Next

                                     ' Expand root nodes
                                     For Each rootNode As TreeNodeAdv In TreeViewAdv1.Root.Children
                                         ' Only the top-level rows are expanded here.
                                         rootNode.Expand()
                                     Next

                                     ' Start web server
                                     hardwareMonitor.StartWebServerAsync(8080)

                                     ' Start the update timer
                                     updateTimer.Interval = 1000
                                     ' The timer starts only after the model and nodeIndex are
                                     ' complete, so the first tick always finds every built sensor
                                     ' indexed. The 1000 ms interval is counted from each restart
                                     ' at the end of an update, not on a fixed beat.
                                     updateTimer.Start()

                                     ' Root Start
                                     frmFlash.Close()
                                     Me.Opacity = 1
                                     Me.ShowInTaskbar = True

                                     ' Read settings
                                     If My.Settings.ontop = "Yes" Then
                                         ' SetOnTopToolStripMenuItem1_Click stores either "Yes" or
                                         ' an empty string, and any value other than "Yes" counts
                                         ' as off.
                                         TopMost = True
                                         SetOnTopToolStripMenuItem1.Checked = True
                                     Else
                                         TopMost = False
                                         SetOnTopToolStripMenuItem1.Checked = False
                                     End If

                                     ' gridstyle holds the string one of the four grid menu
                                     ' handlers saved. An empty or unknown value falls to the Else
                                     ' branch, which behaves like "Both".
                                     If My.Settings.gridstyle = "None" Then
                                         TreeViewAdv1.GridLineStyle = GridLineStyle.None
                                         TreeViewAdv1.Invalidate()
                                         NoneToolStripMenuItem1.Checked = True
                                         HorizontalToolStripMenuItem1.Checked = False
                                         VerticalToolStripMenuItem1.Checked = False
                                         BothToolStripMenuItem1.Checked = False
                                     ElseIf My.Settings.gridstyle = "Horizontal" Then
                                         TreeViewAdv1.GridLineStyle = GridLineStyle.Horizontal
                                         TreeViewAdv1.Invalidate()
                                         NoneToolStripMenuItem1.Checked = False
                                         HorizontalToolStripMenuItem1.Checked = True
                                         VerticalToolStripMenuItem1.Checked = False
                                         BothToolStripMenuItem1.Checked = False
                                     ElseIf My.Settings.gridstyle = "Vertical" Then
                                         TreeViewAdv1.GridLineStyle = GridLineStyle.Vertical
                                         TreeViewAdv1.Invalidate()
                                         NoneToolStripMenuItem1.Checked = False
                                         HorizontalToolStripMenuItem1.Checked = False
                                         VerticalToolStripMenuItem1.Checked = True
                                         BothToolStripMenuItem1.Checked = False
                                     ElseIf My.Settings.gridstyle = "Both" Then
                                         TreeViewAdv1.GridLineStyle = GridLineStyle.HorizontalAndVertical
                                         TreeViewAdv1.Invalidate()
                                         NoneToolStripMenuItem1.Checked = False
                                         HorizontalToolStripMenuItem1.Checked = False
                                         VerticalToolStripMenuItem1.Checked = False
                                         BothToolStripMenuItem1.Checked = True
                                     Else
                                         TreeViewAdv1.GridLineStyle = GridLineStyle.HorizontalAndVertical
                                         TreeViewAdv1.Invalidate()
                                         NoneToolStripMenuItem1.Checked = False
                                         HorizontalToolStripMenuItem1.Checked = False
                                         VerticalToolStripMenuItem1.Checked = False
                                         BothToolStripMenuItem1.Checked = True
                                     End If

                                     ' Load set Visible to False, so Show is what makes the now
                                     ' fully opaque window appear.
                                     Me.Show()
                                     Me.BringToFront()
                                 End Sub))
    End Sub

    ''' <summary>
    ''' Builds a UI copy of the monitor's data as hardware, child hardware, sub-hardware, category
    ''' and sensor. At the second and third levels only HardwareNode children are followed and other
    ''' kinds are skipped. At the fourth level every child must be a SensorCategoryNode, because the
    ''' typed For Each casts each one. Each sensor is also indexed under its five-part path.
    ''' </summary>
    Private Function BuildInitialTree() As List(Of SensorNode)
        Dim treeItems As New List(Of SensorNode)()

        ' Get the full tree data
        Dim allTreeData As List(Of Hardware.HardwareNode) = hardwareMonitor.GetAllHardwareData()

        For Each hwNode As Hardware.HardwareNode In allTreeData
            Dim hwUI As New SensorNode(hwNode.Name)
            ' The top two levels get fixed icons; only the sub-hardware level picks one from its
            ' type.
            hwUI.Icon = IconChange.icomputer

            For Each child In hwNode.Children
                If TypeOf child Is Hardware.HardwareNode Then
                    Dim childHw = CType(child, Hardware.HardwareNode)
                    Dim childUI As New SensorNode(childHw.Name)
                    childUI.Icon = IconChange.MotherboardIcon

                    For Each subChild In childHw.Children
                        If TypeOf subChild Is Hardware.HardwareNode Then
                            Dim subChildHw = CType(subChild, Hardware.HardwareNode)
                            Dim subChildUI As New SensorNode(subChildHw.Name)

                            ' The lower-cased type is tested by substring in this order, so the
                            ' first match wins. For example, a type "GpuCard" becomes "gpucard",
                            ' fails "cpu", matches "gpu" and gets GpuIcon. A type with no match
                            ' gets no icon.
                            Dim hardwareType As String = subChildHw.HardwareType.ToLower()
                            If hardwareType.Contains("cpu") Then
                                subChildUI.Icon = IconChange.CpuIcon
                            ElseIf hardwareType.Contains("gpu") Then
                                subChildUI.Icon = IconChange.GpuIcon
                            ElseIf hardwareType.Contains("ram") Then
                                subChildUI.Icon = IconChange.iram
                            ElseIf hardwareType.Contains("hdd") Then
                                subChildUI.Icon = IconChange.HddIcon
                            ElseIf hardwareType.Contains("battery") Then
                                subChildUI.Icon = IconChange.ibattery
                            ElseIf hardwareType.Contains("network") Then
                                subChildUI.Icon = IconChange.inetwork
                            Else
                                subChildUI.Icon = Nothing
                            End If

                            For Each categoryNode As Hardware.SensorCategoryNode In subChildHw.Children
                                Dim categoryUI As New SensorNode(categoryNode.CategoryName)
                                categoryUI.Icon = GetCategoryIcon(categoryNode.CategoryName)
                                categoryUI.IsCategory = True

                                For Each sensor In categoryNode.Children
                                    ' The names are joined with backslashes, for example
                                    ' "PC\Board\Chip\Temperatures\Core 1".
                                    ' UpdateSensorValuesThread builds the same string, and its
                                    ' values reach this node only if the two match exactly.
                                    Dim sensorPath As String = hwNode.Name & "\" & childHw.Name & "\" & subChildHw.Name & "\" & _
                                                              categoryNode.CategoryName & "\" & sensor.SensorName

                                    Dim sensorUI As New SensorNode(sensor.SensorName)
                                    sensorUI.Value = sensor.Value
                                    sensorUI.Max = sensor.Max
                                    sensorUI.IsCategory = False
                                    sensorUI.Icon = GetSensorIcon(sensor.SensorName)

                                    ' Add to nodeIndex for faster lookup during updates
                                    nodeIndex(sensorPath) = sensorUI

                                    categoryUI.Nodes.Add(sensorUI)
                                Next

                                subChildUI.Nodes.Add(categoryUI)
                            Next

                            childUI.Nodes.Add(subChildUI)
                        End If
                    Next

                    hwUI.Nodes.Add(childUI)
                End If
            Next

            treeItems.Add(hwUI)
        Next

        Return treeItems
    End Function

    ''' <summary>
    ''' The name is lower-cased first, so matching ignores case. Singular and plural forms of fan
    ''' and voltage give the same icon, and an unlisted category gives Nothing.
    ''' </summary>
    Private Function GetCategoryIcon(category As String) As Image
        Select Case category.ToLower()
            Case "clocks"
                Return IconChange.sclock
            Case "loads"
                Return IconChange.sload
            Case "temperatures"
                Return IconChange.stemp
            Case "power"
                Return IconChange.spower
            Case "fan"
                Return IconChange.sfan
            Case "fans"
                Return IconChange.sfan
            Case "voltage"
                Return IconChange.svoltage
            Case "voltages"
                Return IconChange.svoltage
            Case "memory"
                Return IconChange.susage
            Case "other"
                Return IconChange.iother
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Test order matters because the later tests overlap. "Full Charge Capacity" has "charge" and
    ''' no "rate", so it gets spercent. "Discharge Rate" has "rate", so it skips the first test,
    ''' then matches "discharge rate" before the "charge rate" test, which would also match it.
    ''' "Charge Rate" reaches schargerate. A name matching none of the tests gets Nothing.
    ''' </summary>
    Private Function GetSensorIcon(sensorName As String) As Image
        If sensorName Is Nothing Then Return Nothing

        Dim lowerName As String = sensorName.ToLower()

        If lowerName.Contains("charge") AndAlso Not lowerName.Contains("rate") Then
            Return IconChange.spercent
        ElseIf lowerName.Contains("discharge rate") Then
            Return IconChange.sdischargerate
        ElseIf lowerName.Contains("charge rate") Then
            Return IconChange.schargerate
        ElseIf lowerName.Contains("chemistry") Then
            Return IconChange.schemistry
        ElseIf lowerName.Contains("manufacturer") Then
            Return IconChange.smanufacturer
        ElseIf lowerName.Contains("design capacity") Then
            Return IconChange.sdesigncapacity
        ElseIf lowerName.Contains("voltage") Then
            Return IconChange.svoltage
        ElseIf lowerName.Contains("health") Then
            Return IconChange.shealth
        ElseIf lowerName.Contains("download") Then
            Return IconChange.sdownload
        ElseIf lowerName.Contains("upload") Then
            Return IconChange.supload
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Stopping the timer keeps only one update in flight; UpdateUIWithSensorValues restarts it
    ''' once the new values are on screen.
    ''' </summary>
    Private Sub updateTimer_Tick(sender As Object, e As EventArgs) Handles updateTimer.Tick
        updateTimer.Stop()

        ' Start update in new thread. Finished threads are dropped first, so the list keeps only
        ' the ones that may still run.
        Dim updateThread As New Thread(AddressOf UpdateSensorValuesThread)
        updateThread.IsBackground = True
        threadList.RemoveAll(Function(worker) Not worker.IsAlive)
        threadList.Add(updateThread)
        updateThread.Start()
    End Sub

    ''' <summary>
    ''' Takes a fresh snapshot off the UI thread and walks it with the same level shape and path
    ''' format as BuildInitialTree, keeping Value and Max in a local dictionary. It then passes that
    ''' dictionary to the UI thread with a blocking Invoke. If a path repeats, only the first
    ''' sensor's values are kept.
    ''' </summary>
    Private Sub UpdateSensorValuesThread()
        Dim sensorValues As New Dictionary(Of String, SensorData)()

        ' Only get sensor values without rebuilding the tree
        Dim allTreeData As List(Of Hardware.HardwareNode) = hardwareMonitor.GetAllHardwareData()

        ' Collect the sensor values from hardware first (expensive operation)
        For i As Integer = 0 To allTreeData.Count - 1
            Dim hwNode = allTreeData(i)
            For j As Integer = 0 To hwNode.Children.Count - 1
                ' As in BuildInitialTree, only HardwareNode children are followed at this level
                ' and the next.
                If TypeOf hwNode.Children(j) Is Hardware.HardwareNode Then
                    Dim childHw = CType(hwNode.Children(j), Hardware.HardwareNode)
                    For k As Integer = 0 To childHw.Children.Count - 1
                        If TypeOf childHw.Children(k) Is Hardware.HardwareNode Then
                            Dim subChildHw = CType(childHw.Children(k), Hardware.HardwareNode)
                            For l As Integer = 0 To subChildHw.Children.Count - 1
                                ' Every child at this level must be a SensorCategoryNode, or this
                                ' cast throws.
                                Dim categoryNode = CType(subChildHw.Children(l), Hardware.SensorCategoryNode)
                                ' Process sensors
                                For m As Integer = 0 To categoryNode.Children.Count - 1
                                    Dim sensor = categoryNode.Children(m)
                                    ' This must produce exactly the key format used for nodeIndex
                                    ' in BuildInitialTree, or no node is updated.
                                    Dim sensorPath As String = hwNode.Name & "\" & childHw.Name & "\" & subChildHw.Name & "\" & _
                                                             categoryNode.CategoryName & "\" & sensor.SensorName

                                    ' Add to local dictionary, not touching the UI yet
                                    If Not sensorValues.ContainsKey(sensorPath) Then
                                        Dim data As New SensorData()
                                        data.Value = sensor.Value
                                        data.Max = sensor.Max
                                        sensorValues.Add(sensorPath, data)
                                    End If
                                Next
                            Next
                        End If
                    Next
                End If
            Next
        Next

        ' Now update the UI on the UI thread
        Me.Invoke(New UpdateUIDelegate(AddressOf UpdateUIWithSensorValues), sensorValues)
    End Sub

    ' Delegate for invoking UI updates
    Private Delegate Sub UpdateUIDelegate(ByVal obj As Object)

    ''' <summary>
    ''' Runs on the UI thread. It copies each value into the node indexed under the same path; a
    ''' path with no node, such as a sensor that appeared after the tree was built, is ignored until
    ''' Refresh. It then feeds the monitor dialog, repaints the tree and restarts the timer for the
    ''' next cycle.
    ''' </summary>
    Private Sub UpdateUIWithSensorValues(ByVal obj As Object)
        Dim sensorValues = CType(obj, Dictionary(Of String, SensorData))

        ' Update the values quickly without accessing the tree model directly
        For Each item In sensorValues
            Dim pathKey As String = item.Key
            Dim data As SensorData = item.Value

            If nodeIndex.ContainsKey(pathKey) Then
                Dim nodeUI As SensorNode = nodeIndex(pathKey)
                nodeUI.Value = data.Value
                nodeUI.Max = data.Max
            End If
        Next

        ' Selected Monitoring Update Values
        If Not frmMonitor Is Nothing AndAlso frmMonitor.Visible AndAlso Not String.IsNullOrEmpty(frmMonitor.MonitoredSensorId) Then
            ' MonitoredSensorId holds the same path key set in TreeViewAdv1_DoubleClick, so it
            ' looks up directly in this snapshot. Invoke calls still run during the dialog's modal
            ' loop, which is how an open dialog keeps receiving values.
            If sensorValues.ContainsKey(frmMonitor.MonitoredSensorId) Then
                Dim data = sensorValues(frmMonitor.MonitoredSensorId)
                frmMonitor.lbvalue.Text = data.Value
                frmMonitor.lbmax.Text = data.Max
            End If
        End If

        ' Force redraw ONLY of visible values to reduce flicker
        TreeViewAdv1.Invalidate()

        ' Continue the update cycle
        updateTimer.Start()
    End Sub

    ''' <summary>
    ''' Overwrites the file, since append is False, and writes UTF-8 so the box-drawing characters
    ''' from WriteNodeToFile are preserved. Each top-level node is written at depth 0, and its
    ''' subtree recurses from there.
    ''' </summary>
    Private Sub SaveTreeToText(ByVal filePath As String)
        ' Implementasi penyimpanan struktur TreeView ke file teks
        ' Menggunakan model.Nodes untuk mengakses data yang ditampilkan di TreeView
        Using writer As New StreamWriter(filePath, False, System.Text.Encoding.UTF8)
            ' Rekursif untuk menulis semua node dan sub-node
            For Each node As SensorNode In model.Nodes
                WriteNodeToFile(writer, node, 0)
            Next
        End Using
    End Sub

    ' Helper method untuk menulis node dengan level indentasi
    Private Sub WriteNodeToFile(writer As StreamWriter, node As SensorNode, level As Integer)
        ' Menambahkan indentasi berdasarkan level node
        Dim indent As String = New String(" "c, level * 4)

        ' Menulis data node ke file
        If node.IsCategory Then
            ' Category rows get a └─ marker and no values. Rows with children print only their
            ' name, and leaf rows print name, value and max in padded columns.
            writer.WriteLine(indent & "└─ " & node.Name)
        Else
            ' Menggunakan PadRight agar data tersusun rapi dalam kolom
            If node.Nodes.Count > 0 Then
                writer.WriteLine(indent & node.Name)
            Else
                ' Each level adds four spaces of indent. For example, at depth 4 with name "Core
                ' 1", this text is 16 + 3 + 6 = 25 characters, padded to 40. PadRight never
                ' truncates, so a longer name pushes the value column right.
                Dim nameText As String = indent & "├─ " & node.Name
                ' Maps Nothing to "", because PadRight cannot be called on Nothing.
                Dim valueText As String = If(String.IsNullOrEmpty(node.Value), "", node.Value)
                Dim maxText As String = If(String.IsNullOrEmpty(node.Max), "", "Max: " & node.Max)

                ' Menyusun output dengan jarak yang konsisten
                writer.WriteLine(nameText.PadRight(40) & valueText.PadRight(12) & maxText)
            End If
        End If

        ' Rekursif melanjutkan ke child node
        For Each childNode As SensorNode In node.Nodes
            WriteNodeToFile(writer, childNode, level + 1)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds everything on the UI thread, so the window does not respond while the new monitor,
    ''' battery report and tree are created. An update thread already past its read stays blocked in
    ''' Invoke until this method returns. Its values are then matched against the new nodeIndex by
    ''' path.
    ''' </summary>
    Private Sub ReloadAllTreeData()
        ' Hentikan timer update untuk mencegah race condition
        updateTimer.Stop()

        ' Bersihkan treeview terlebih dahulu (dari UI thread)
        model.Nodes.Clear()
        ' Clearing the index together with the model means no removed node keeps receiving values;
        ' BuildInitialTree fills it again.
        nodeIndex.Clear()

        ' Build initial tree dengan data terbaru. The previous monitor is disposed, which also
        ' stops its web server, and the new one serves the page and API in its place.
        hardwareMonitor.Dispose()
        hardwareMonitor = New Hardware()
        ' Uses the same port as start-up. OnStarted reads the real URL back when the new instance
        ' raises OnWebServerStarted.
        hardwareMonitor.StartWebServerAsync(8080)
        If hardwareMonitor.HasBattery Then
            CreateBatteryReport()
        End If

        Dim initialTree = BuildInitialTree()

        ' Tambahkan data ke treeview
        For i As Integer = 0 To initialTree.Count - 1
            model.Nodes.Add(initialTree(i))
        Next

        ' Expand root nodes
        For i As Integer = 0 To TreeViewAdv1.Root.Children.Count - 1
            TreeViewAdv1.Root.Children(i).Expand()
        Next

        ' Force redraw dan restart timer
        TreeViewAdv1.Invalidate()
        updateTimer.Start()

        ' Update status
        Dim timecheck As String = DateTime.Now.ToString("HH:mm:ss")
        lbstatus1.Text = "Monitoring Data refreshed at " & timecheck
    End Sub

    ''' <summary>
    ''' Opens frmMonitor modally for a sensor row that has a value. SensorNode stores no path, so
    ''' the path is found by searching nodeIndex for this exact node by reference. If the node is
    ''' not indexed, the id stays empty and UpdateUIWithSensorValues never feeds the dialog.
    ''' </summary>
    Private Sub TreeViewAdv1_DoubleClick(sender As Object, e As EventArgs) Handles TreeViewAdv1.DoubleClick
        If TreeViewAdv1.SelectedNode IsNot Nothing Then
            Dim selectedNode As TreeNodeAdv = TreeViewAdv1.SelectedNode
            Dim selectedSensor As SensorNode = TryCast(selectedNode.Tag, SensorNode)

            If selectedSensor IsNot Nothing AndAlso Not selectedSensor.IsCategory AndAlso Not String.IsNullOrEmpty(selectedSensor.Value) Then
                Dim sensorName As String = selectedSensor.Name
                Dim sensorFullid As String = ""

                ' Get full path for the sensor
                For Each kvp In nodeIndex
                    If kvp.Value Is selectedSensor Then
                        sensorFullid = kvp.Key
                        Exit For
                    End If
                Next

                ' Extract sensor name properly
                Dim title As String = "Monitor: " & sensorName

                ' For a sensor row the parent is its category, giving a title such as "Monitor:
                ' Temperatures - Core 1".
                If selectedNode.Parent IsNot Nothing AndAlso TypeOf selectedNode.Parent.Tag Is SensorNode Then
                    Dim parentNode As SensorNode = CType(selectedNode.Parent.Tag, SensorNode)
                    title = "Monitor: " & parentNode.Name & " - " & sensorName
                End If

                ' "Wait..." stays until the next update cycle writes a value. Max starts from what
                ' the tree already shows.
                frmMonitor.lbvalue.Text = "Wait..."
                frmMonitor.MonitoredSensorId = sensorFullid
                frmMonitor.Text = title
                frmMonitor.lbmax.Text = selectedSensor.Max
                frmMonitor.ShowDialog()
                frmMonitor.BringToFront()

            End If
        End If
    End Sub

    Private Sub SaveMonitoringDataToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SaveMonitoringDataToolStripMenuItem1.Click
        ' Implementasi penyimpanan struktur TreeView ke file teks
        ' Menggunakan model.Nodes untuk mengakses data yang ditampilkan di TreeView
        Dim saveFileDialog As New SaveFileDialog()
        saveFileDialog.Title = "Save Monitoring Data"
        saveFileDialog.FileName = ""
        saveFileDialog.Filter = "Text Files (*.txt)|*.txt"
        ' Overrides the empty name set above. Machine name and time are joined with no separator,
        ' so machine "PC1" at 14:05:09 gives "HardMon_PC1140509.txt".
        saveFileDialog.FileName = "HardMon_" & System.Environment.MachineName & DateTime.Now.ToString("HHmmss") & ".txt"

        If saveFileDialog.ShowDialog() = DialogResult.OK Then
            Dim filePath As String = saveFileDialog.FileName
            SaveTreeToText(filePath)
            lbstatus1.Text = "Monitoring Data successfully saved."

            ' Opens the saved file through the shell with whatever program is associated with
            ' .txt.
            Process.Start(filePath)

        End If
    End Sub

    ''' <summary>
    ''' Each NodeTextBox has its own Font property, so the chosen font goes to the tree and to every
    ''' text control; the icon control is left unchanged.
    ''' </summary>
    Private Sub FontToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles FontToolStripMenuItem1.Click
        FontDialog1.Font = TreeViewAdv1.Font
        If FontDialog1.ShowDialog() = DialogResult.OK Then
            TreeViewAdv1.Font = FontDialog1.Font
            For Each nodeControl In TreeViewAdv1.NodeControls
                If TypeOf nodeControl Is NodeTextBox Then
                    DirectCast(nodeControl, NodeTextBox).Font = FontDialog1.Font
                End If
            Next
            TreeViewAdv1.Invalidate()
            lbstatus1.Text = "Font Changed to " & FontDialog1.Font.Name & " " & FontDialog1.Font.Size
        End If
    End Sub

    ''' <summary>
    ''' Each of the four grid handlers applies its style, saves the string that start-up reads back,
    ''' and checks only its own item so exactly one stays checked.
    ''' </summary>
    Private Sub BothToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles BothToolStripMenuItem1.Click
        TreeViewAdv1.GridLineStyle = GridLineStyle.HorizontalAndVertical
        TreeViewAdv1.Invalidate()
        My.Settings.gridstyle = "Both"
        My.Settings.Save()

        NoneToolStripMenuItem1.Checked = False
        HorizontalToolStripMenuItem1.Checked = False
        VerticalToolStripMenuItem1.Checked = False
        BothToolStripMenuItem1.Checked = True
    End Sub

    Private Sub VerticalToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles VerticalToolStripMenuItem1.Click
        TreeViewAdv1.GridLineStyle = GridLineStyle.Vertical
        TreeViewAdv1.Invalidate()
        My.Settings.gridstyle = "Vertical"
        My.Settings.Save()

        NoneToolStripMenuItem1.Checked = False
        HorizontalToolStripMenuItem1.Checked = False
        VerticalToolStripMenuItem1.Checked = True
        BothToolStripMenuItem1.Checked = False
    End Sub

    Private Sub HorizontalToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles HorizontalToolStripMenuItem1.Click
        TreeViewAdv1.GridLineStyle = GridLineStyle.Horizontal
        TreeViewAdv1.Invalidate()
        My.Settings.gridstyle = "Horizontal"
        My.Settings.Save()

        NoneToolStripMenuItem1.Checked = False
        HorizontalToolStripMenuItem1.Checked = True
        VerticalToolStripMenuItem1.Checked = False
        BothToolStripMenuItem1.Checked = False
    End Sub

    Private Sub NoneToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles NoneToolStripMenuItem1.Click
        TreeViewAdv1.GridLineStyle = GridLineStyle.None
        TreeViewAdv1.Invalidate()
        My.Settings.gridstyle = "None"
        My.Settings.Save()

        NoneToolStripMenuItem1.Checked = True
        HorizontalToolStripMenuItem1.Checked = False
        VerticalToolStripMenuItem1.Checked = False
        BothToolStripMenuItem1.Checked = False
    End Sub

    ''' <summary>
    ''' Toggles based on the current check mark. Off is saved as an empty string, which start-up
    ''' treats like any value that is not "Yes".
    ''' </summary>
    Private Sub SetOnTopToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SetOnTopToolStripMenuItem1.Click
        If SetOnTopToolStripMenuItem1.Checked = True Then
            SetOnTopToolStripMenuItem1.Checked = False
            Me.TopMost = False
            My.Settings.ontop = ""
            My.Settings.Save()
            lbstatus1.Text = "Set on top Disabled"
        Else
            SetOnTopToolStripMenuItem1.Checked = True
            Me.TopMost = True
            My.Settings.ontop = "Yes"
            My.Settings.Save()
            lbstatus1.Text = "Set on top Enabled"
        End If
    End Sub

    Private Sub RefreshToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles RefreshToolStripMenuItem1.Click
        ReloadAllTreeData()
    End Sub

    Private Sub ExitToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem1.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Opens License.txt through the shell. A missing file or a missing file association is
    ''' ignored.
    ''' </summary>
    Private Sub LicenseTermsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles LicenseTermsToolStripMenuItem1.Click
        Try
            Process.Start(Path.Combine(Application.StartupPath, "License.txt"))
        Catch ex As Exception
            ' Abaikan jika file License.txt tidak ditemukan
        End Try
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem1.Click
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' The event may be raised off the UI thread, so OnStarted is marshalled over when needed.
    ''' OnStarted reads the URL from the monitor itself.
    ''' </summary>
    Private Sub hardwareMonitor_OnWebServerStarted(url As String) Handles hardwareMonitor.OnWebServerStarted
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf OnStarted))
        Else
            OnStarted()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first IPv4 address in the order GetHostAddresses lists them, and falls back to
    ''' loopback when there is none.
    ''' </summary>
    Private Function GetLocalIPAddress() As String
        ' Mendapatkan alamat IP lokal dari komputer
        Dim hostName = System.Net.Dns.GetHostName()
        Dim ips As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(hostName)
        For Each ip As System.Net.IPAddress In ips
            If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                ' Hanya mengembalikan alamat IPv4
                Return ip.ToString()
            End If
        Next
        ' Jika tidak ditemukan alamat IPv4, kembalikan alamat loopback
        Return "127.0.0.1"
    End Function

    Private Sub OnStarted()
        openweb.Visible = True
        linkweb.Visible = True
        lbor.Visible = True
        linkapi.Visible = True
        ' Tampilkan alamat IP lokal di label atau tempat lain
        Dim localIP = GetLocalIPAddress()
        Dim networkurl = "http://" & localIP & ":"
        webServerUrl = hardwareMonitor.GetWebServerURL()
        Dim serverUri As New System.Uri(webServerUrl)
        webServerPort = serverUri.Port
        linkweb.Text = networkurl & serverUri.Port
        linkapi.Text = networkurl & serverUri.Port & "/api"
    End Sub

    ''' <summary>
    ''' The three toolbar buttons run the matching menu handlers through PerformClick, so each
    ''' action is written once.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        FontToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        SaveMonitoringDataToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        RefreshToolStripMenuItem1.PerformClick()
    End Sub

    Private Sub linkweb_Click(sender As Object, e As EventArgs) Handles linkweb.Click
        ' Opens the page in the embedded browser, which is hidden during each navigation and shown
        ' once the document completes.
        WebBrowser1.Navigate(linkweb.Text)
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' While the page is shown, the tree actions on the toolbar and the File and View menus are
        ' disabled, and ToolStripButton4 appears as the way back. Navigating and
        ' ToolStripButton4_Click reverse these same settings.
        WebBrowser1.Visible = True
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        ToolStripButton3.Enabled = False
        FileToolStripMenuItem1.Enabled = False
        ViewToolStripMenuItem1.Enabled = False
        ToolStripButton4.Visible = True
        Me.Text = "HardMon 2.5 (" & linkweb.Text & ")"
    End Sub

    ''' <summary>
    ''' Fires before every navigation, including links followed inside the page. The browser hides
    ''' and the tree controls re-enable until DocumentCompleted runs again.
    ''' </summary>
    Private Sub WebBrowser1_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        WebBrowser1.Visible = False
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = True
        FileToolStripMenuItem1.Enabled = True
        ViewToolStripMenuItem1.Enabled = True
        ToolStripButton4.Visible = False
    End Sub

    ''' <summary>
    ''' Restores the tree view with the same control settings as Navigating, plus the start-up
    ''' title.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = True
        FileToolStripMenuItem1.Enabled = True
        ViewToolStripMenuItem1.Enabled = True
        ToolStripButton4.Visible = False
        WebBrowser1.Visible = False
        Me.Text = "HardMon 2.5 (" & System.Environment.MachineName & ")"
    End Sub

    Private Sub linkapi_Click(sender As Object, e As EventArgs) Handles linkapi.Click
        ' Opens the API link through the shell, outside the embedded browser.
        Process.Start(linkapi.Text)
    End Sub
End Class
