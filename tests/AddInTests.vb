Imports Microsoft.Office.Tools.Ribbon

Public Class AddInTests
    ''' <summary>
    ''' Builds the smallest workbook these tests use: a visible sheet A1, which the structure form
    ''' later lists among its sheets, plus hidden GenPre and CatGeneral.
    ''' </summary>
    Private Shared Sub Libro(wb As ClosedXML.Excel.XLWorkbook)
        wb.AddWorksheet("A1")
        wb.AddWorksheet("GenPre").Hide()
        wb.AddWorksheet("CatGeneral").Hide()
    End Sub

    <Fact>
    Public Sub HostLoadsTheAddInAndTheLicenceCheckRefuses()
        Using world As New World(AddressOf Libro)
            Dim addIn As New selvimex.ThisAddIn(world.App)
            Dim ribbons As RibbonBase() = Nothing
            ' Load runs inside Dialogs.Run so the message raised while loading is captured rather
            ' than shown; exactly one is expected, the serial-number refusal.
            Dim seen = Dialogs.Run(Sub() ribbons = addIn.Load())

            Assert.Equal(1, seen.Count)
            Assert.Contains("No se ha podido obtener el número serial del equipo", seen(0))
            Dim botones = ribbons.SelectMany(Function(r) r.Tabs).SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).ToList()
            ' Buttons are gathered across every ribbon, tab and group; with the licence refused,
            ' none of the 15 may be enabled.
            Assert.Equal(15, botones.Count)
            Assert.All(botones, Sub(b) Assert.False(b.Enabled))
            ' The ribbon Load returned must be the very instance the add-in's Globals hand out,
            ' not a second copy.
            Assert.Same(ribbons(0), selvimex.Globals.Ribbons.Ribbon1)
        End Using
    End Sub

    <Fact>
    Public Sub RibbonButtonsOpenTheirFormsWithIconsAndLists()
        Using world As New World(AddressOf Libro)
            ' All four clicks share one Dialogs.Run, so a message from any of them fails the
            ' Assert.Empty that follows.
            Dim seen = Dialogs.Run(Sub()
                                       World.Click("BtnLibre")
                                       World.Click("BtnInstalaciones")
                                       World.Click("BtnEstructura")
                                       World.Click("BtnTipoCine")
                                   End Sub)
            Assert.Empty(seen)
            Dim libre = selvimex.CuantificadorGDRibbon.myFormLibre
            Assert.True(libre.Visible)
            Assert.NotNull(libre.Icon)
            Assert.Equal({"Longitud", "Superficie", "Piezas"}, libre.CmbCuantificar.Items.Cast(Of String)())
            Assert.Equal("Unico", selvimex.CuantificadorGDRibbon.myFormInstalacionElectrica.CmbCuantificar.Text)
            Assert.Contains("A1", selvimex.CuantificadorGDRibbon.myFormEstructuraMetalica.CmbHojaA50.Items.Cast(Of Object)().Select(Function(i) CStr(i)))
            ' BtnTipoCine's form is looked up through Application.OpenForms; Single fails if none
            ' or more than one is open.
            Dim cine = Application.OpenForms.OfType(Of selvimex.FormAuxiliarForm1)().Single()
            Assert.Equal(38, cine.ComboBox2.Items.Count)

            ' A closed form is made anew by its button.
            libre.Close()
            World.Click("BtnLibre")
            ' After Close, the shared field must hold a newly built form rather than the closed
            ' instance.
            Assert.NotSame(libre, selvimex.CuantificadorGDRibbon.myFormLibre)
            Assert.True(selvimex.CuantificadorGDRibbon.myFormLibre.Visible)
        End Using
    End Sub
End Class
