''' <summary>
''' Declares the Form2 class with an empty body that defines no members.
''' </summary>
Public Class Form2

End Class
