''' <summary>
''' A device in range: its name and the manufacturer code from its advertisement.
''' </summary>
Public Class mireZa
    Public Property Name As String
    Public Property Manuf As UShort
End Class
