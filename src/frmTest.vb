''' <summary>
''' Declares a class with no members, adding no behavior of its own.
''' </summary>
Public Class frmTest

End Class
