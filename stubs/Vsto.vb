' Stand-in for the VSTO runtime (Microsoft.Office.Tools): the add-in base that the host loads, and the
' ribbon designer's classes. Only what ThisAddIn, ThisRibbonCollection and the ribbon use.
Namespace Microsoft.Office.Tools
    Public MustInherit Class AddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected MustOverride Function CreateRibbonObjects() As Ribbon.RibbonBase()

        ''' <summary>What VSTO does when Excel loads the add-in: Startup, then the ribbons and their Load.</summary>
        Public Function Load() As Ribbon.RibbonBase()
            RaiseEvent Startup(Me, EventArgs.Empty)
            Dim ribbons = CreateRibbonObjects()
            For Each r In ribbons
                r.OnLoad()
            Next
            Return ribbons
        End Function

        Public Sub Unload()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonFactory
        Friend ReadOnly Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab()
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup()
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton()
        End Function
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            Me.factory = factory
        End Sub

        Protected Function GetRibbon(Of T)() As T
            Return factory.Ribbons.OfType(Of T)().FirstOrDefault()
        End Function
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public MustInherit Class RibbonBase
        Implements IDisposable

        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load As EventHandler(Of RibbonUIEventArgs)

        Protected Sub New(factory As RibbonFactory)
            Me.Factory = factory
            factory.Ribbons.Add(Me)
        End Sub

        Friend Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Factory.Ribbons.Remove(Me)
        End Sub
    End Class

    Public Class RibbonTab
        Public Property Name As String
        Public Property Label As String
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Public Property Name As String
        Public Property Label As String
        ''' <summary>
        ''' Items holds only RibbonButton in this stub, whereas VSTO's RibbonGroup.Items is a list
        ''' of any RibbonControl, so the host and tests can treat every item as a button.
        ''' </summary>
        Public ReadOnly Property Items As New List(Of RibbonButton)
    End Class

    Public Class RibbonButton
        Public Property Name As String
        Public Property Label As String
        Public Property Enabled As Boolean = True
        Public Event Click As EventHandler(Of RibbonControlEventArgs)

        ''' <summary>What Office does when the user clicks the button: nothing while it is disabled.</summary>
        Public Sub PerformClick()
            If Enabled Then RaiseEvent Click(Me, New RibbonControlEventArgs())
        End Sub
    End Class
End Namespace
