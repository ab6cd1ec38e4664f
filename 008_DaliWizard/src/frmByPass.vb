''' <summary>
''' Declares the bypass form, which adds no members of its own.
''' </summary>
Public Class frmByPass
End Class
