''' <summary>
''' Declares the class with no members, so it adds no behavior here.
''' </summary>
Public Class Form1

End Class
