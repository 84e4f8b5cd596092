'------------------------------------------------------------------------------
' Lo que VSTO genera para el complemento, reducido a lo que el código lee:
' ThisAddIn.Application, Globals.ThisAddIn y la colección de cintas.
'------------------------------------------------------------------------------
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Friend Application As Excel.Application

    Public Sub New(ByVal application As Excel.Application)
        Me.Application = application
        Globals.ThisAddIn = Me
    End Sub

    Protected Overrides Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
        Return New Microsoft.Office.Tools.Ribbon.RibbonBase() {New CuantificadorGDRibbon()}
    End Function
End Class

Friend NotInheritable Class Globals
    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Friend Shared Property ThisAddIn As ThisAddIn

    Friend Shared ReadOnly Property Factory As New Microsoft.Office.Tools.Ribbon.RibbonFactory()

    Friend Shared ReadOnly Property Ribbons As ThisRibbonCollection
        Get
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New ThisRibbonCollection(Factory)
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class
