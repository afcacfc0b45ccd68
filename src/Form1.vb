''' <summary>
''' Declares the Form1 class with an empty body, adding no fields, handlers or logic.
''' </summary>
Public Class Form1

End Class
