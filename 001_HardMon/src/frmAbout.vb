''' <summary>
''' The About dialog: the program's name and copyright. A click on Form1 closes it.
''' </summary>
Public Class frmAbout

End Class
