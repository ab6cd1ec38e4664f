''' <summary>
''' Declares the frmMDali class, which adds no members of its own here.
''' </summary>
Public Class frmMDali

End Class
