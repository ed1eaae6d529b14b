''' <summary>
''' Declares a class with no members or behavior of its own.
''' </summary>
Public Class Form3

End Class
