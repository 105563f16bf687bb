''' <summary>
''' Declares a class with no members; its Events region holds nothing.
''' </summary>
Public Class Form1

#Region "Events"

#End Region

End Class
