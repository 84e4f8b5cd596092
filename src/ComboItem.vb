''' <summary>
''' Pairs an integer Id with a display Label; ToString returns Label, so list controls show the
''' label text.
''' </summary>
Public Class ComboItem
    Public Property Id As Integer
    Public Property Label As String

    Public Sub New(id As Integer, label As String)
        Me.Id = id
        Me.Label = label
    End Sub

    Public Overrides Function ToString() As String
        Return Label
    End Function
End Class
