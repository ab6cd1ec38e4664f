' Pairs a display string with an integer ID: list controls show the string, because ToString
' returns it, and the code reads the ID back from the selected item.
Option Strict On
Public Class ListItem

    Private mValue As String
    Private mID As Integer

    Public Sub New(ByVal strValue As String, ByVal intID As Integer)
        mValue = strValue
        mID = intID
    End Sub
    ''' <summary>
    ''' An empty item has blank text and ID 0.
    ''' </summary>
    Public Sub New()
        mValue = ""
        mID = 0
    End Sub
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal Value As String)
            mValue = Value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return mValue
    End Function
End Class
