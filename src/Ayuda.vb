''' <summary>
''' Declares the Ayuda class, which adds no members of its own here.
''' </summary>
Public Class Ayuda

End Class
