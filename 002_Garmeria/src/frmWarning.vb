''' <summary>
''' Declares an empty form class with no fields, handlers or methods here.
''' </summary>
Public Class frmWarning
End Class
