''' <summary>
''' The sensor monitor. Form1 sets the title and MonitoredSensorId, the nodeIndex key of the
''' watched sensor, and its timer writes each reading into lbvalue and lbmax while this is visible.
''' </summary>
Public Class frmMonitor

    Public MonitoredSensorId As String

End Class
