''' <summary>
''' Declares the form class and adds no members or code here.
''' </summary>
Public Class frmRTF

End Class
