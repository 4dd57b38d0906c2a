''' <summary>
''' The loading window. Form1_Load shows it and Form1 closes it once the sensor tree is in.
''' </summary>
Public Class frmFlash

End Class
