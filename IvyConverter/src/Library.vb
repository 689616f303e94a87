''' <summary>
''' Declares a class with no fields, properties or methods.
''' </summary>
Public Class Library

End Class
