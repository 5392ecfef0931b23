''' <summary>
''' Declares the class with an empty body: no fields, methods or events.
''' </summary>
Public Class frmSettings

End Class
