''' <summary>
''' Declares a form class that adds no fields, handlers or other members.
''' </summary>
Public Class Form1

End Class
