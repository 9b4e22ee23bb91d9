''' <summary>
''' Pairs an integer ID with display text, and ToString returns only the text, so controls that list
''' objects by ToString show it while the ID stays retrievable.
''' </summary>
Public Class ComboItem

    Public ID As Integer
    Public Value As String

    Public Sub New(ByVal myID As Integer, ByVal myValue As String)
        Me.ID = myID
        Me.Value = myValue
    End Sub

    Public Overrides Function toString() As String
        toString = Me.Value
    End Function

End Class
