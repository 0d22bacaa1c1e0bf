''' <summary>
''' Progress of an FTP transfer; the sfZip FTP calls set ProgressBar's Maximum and Value.
''' </summary>
Public Class dlgProgressBar
End Class
