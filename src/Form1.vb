''' <summary>
''' The start form. Main hides it: the game draws in the library's own window.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form
End Class
