<System.Diagnostics.DebuggerNonUserCode()>
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "17.0.0.0")>
Friend NotInheritable Class ThisRibbonCollection
    Inherits Global.Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Friend Sub New(ByVal factory As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Friend ReadOnly Property Ribbon1() As CuantificadorGDRibbon
        Get
            Return Me.GetRibbon(Of CuantificadorGDRibbon)()
        End Get
    End Property
End Class
