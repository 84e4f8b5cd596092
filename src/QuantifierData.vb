' Holds quantifier settings, mostly as strings with preset defaults; SelectedColor starts as
' Color.Empty until a color is assigned.
Imports System.Drawing

Public Class QuantifierData
    Public Property PrefixLabel As String
    Public Property NumberOfElements As String = "Unico"
    Public Property QuantifierType As String = "Longitud"
    Public Property SelectedColor As Color = Color.Empty
    Public Property ConsecutiveNumber As String = "1"
    Public Property LabelSize As String = "1"
    Public Property DWGScale As String = "1"
    Public Property PrecisionType As String = "0.00"

End Class
