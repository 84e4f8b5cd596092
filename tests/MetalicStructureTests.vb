Imports Autodesk.AutoCAD.Interop.Common
Imports ClosedXML.Excel
Imports selvimex

''' <summary>FormEstructuraMetalica's jobs through its controls, on the stand-ins and the shipped "Perfiles acero.xlsx".</summary>
Public Class MetalicStructureTests
    ''' <summary>Picks (0,0), (10,0), (10,5), then Esc: length 15.</summary>
    Private Const Tramo = "point 0,0" & vbLf & "point 10,0" & vbLf & "point 10,5" & vbLf & "cancel" & vbLf

    ''' <summary>
    ''' Builds the workbook every test here opens. It has three visible sheets named after the
    ''' grades and the paint sheet, and one hidden sheet.
    ''' </summary>
    Private Shared Sub Libro(wb As XLWorkbook)
        For Each h In {"A50", "A36", "Pintura"}
            wb.AddWorksheet(h)
        Next
        ' GenPre is hidden, and the sheet lists asserted below never show it. The sheet a test
        ' adds later is therefore the workbook's fifth, which is why it appears as Hoja5.
        wb.AddWorksheet("GenPre").Hide()
    End Sub

    ''' <summary>Opens the form from its ribbon button, on a fresh module (no list, no colour).</summary>
    Private Shared Function Abrir() As FormEstructuraMetalica
        ' arregloPe and emcColorElegido are shared fields that outlive a test. Clearing them keeps
        ' a profile list or colour left by an earlier test from showing up in this one.
        MetalicStructureModule.arregloPe = Nothing
        MetalicStructureModule.emcColorElegido = False
        ' Opening the form must raise no dialog. Dialogs.Run returns one entry per dialog it
        ' answered, so an empty list means none opened.
        Assert.Empty(Dialogs.Run(Sub() World.Click("BtnEstructura")))
        Return CuantificadorGDRibbon.myFormEstructuraMetalica
    End Function

    ''' <summary>Types the denomination, picks it, then the size from the metric or imperial list.</summary>
    Private Shared Function Elegir(f As FormEstructuraMetalica, denominacion As String, Optional medida As String = Nothing) As List(Of String)
        Return Dialogs.Run(Sub()
                               ' Typing the text first is what fills ListBoxDenominacion, so the
                               ' SelectedItem assignment that follows has an item to select.
                               f.CmbPerfilImca.Text = denominacion
                               f.ListBoxDenominacion.SelectedItem = denominacion
                               If medida Is Nothing Then Return
                               ' A size is listed under only one system. For example, "200x15" is
                               ' picked from the metric list and "4x4x.250" from the imperial one.
                               If f.ListBoxSistemaMetrico.Items.Contains(medida) Then f.ListBoxSistemaMetrico.SelectedItem = medida Else f.ListBoxSistemaIngles.SelectedItem = medida
                           End Sub)
    End Function

    ''' <summary>
    ''' Hands respuestas to the dialogs in the order they open and returns what each dialog said.
    ''' </summary>
    Private Shared Function Clic(b As Button, ParamArray respuestas() As String) As List(Of String)
        Return Dialogs.Run(Sub() b.PerformClick(), respuestas)
    End Function

    ''' <summary>
    ''' Picks the profile, answers the ColorDialog with the trace colour (red by default), then adds
    ''' the profile. Picking and adding must raise no message; the colour step is not checked.
    ''' </summary>
    Private Shared Sub Agregar(f As FormEstructuraMetalica, denominacion As String, medida As String, Optional rgb As String = "255,0,0")
        Assert.Empty(Elegir(f, denominacion, medida))
        Clic(f.BtnColorTrazoSelect, "color:" & rgb)
        Assert.Empty(Clic(f.BtnAgregar))
    End Sub

    ''' <summary>
    ''' Gives "current/count denomination weight", for example "3/3 L-2x2x.250 4.75". With an empty
    ''' list it reads "0/0  ", the two trailing spaces coming from the blank combo and weight.
    ''' </summary>
    Private Shared Function Estado(f As FormEstructuraMetalica) As String
        Return f.LblPerfilCurrent.Text & "/" & f.LblPerfilCount.Text & " " & f.CmbPerfilImca.Text & " " & f.LblPeso.Text
    End Function

    ''' <summary>Columns C|D|E of a saved row, E rounded to 4 places.</summary>
    Private Shared Function Fila(wb As XLWorkbook, hoja As String, r As Integer) As String
        Dim ws = wb.Worksheet(hoja)
        ' An empty column E gives "", so a row nothing was written to reads "||".
        Return ws.Cell(r, 3).GetString() & "|" & ws.Cell(r, 4).GetString() & "|" & If(ws.Cell(r, 5).IsEmpty(), "", Math.Round(ws.Cell(r, 5).GetDouble(), 4).ToString())
    End Function

    ''' <summary>
    ''' Runs action on another thread and fails if it has not ended in 20 s, so that a hang fails this
    ''' test alone (Mono does not abort a thread spinning in On Error Resume Next).
    ''' </summary>
    Private Shared Sub SinColgarse(action As Action)
        ' A background thread does not keep the test process alive if it never ends.
        Dim hilo As New Threading.Thread(Sub() action()) With {.IsBackground = True}
        hilo.Start()
        ' Join returns False after 20000 ms, which fails the assertion and leaves the thread
        ' running in the background.
        Assert.True(hilo.Join(20000), "Still running after 20 s: hung.")
    End Sub

    <Fact>
    Public Sub TypingAFamilyNameListsItsDenominations()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            ' A lower-case "p" is expected to list IPR and PTR, in that order.
            Assert.Empty(Dialogs.Run(Sub() f.CmbPerfilImca.Text = "p"))
            Assert.Equal({"IPR", "PTR"}, f.ListBoxDenominacion.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub TypingADashBeforeAnyDenominationOrWithoutTheReferenceBookListsNothing()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            ' A dash typed before any denomination is chosen must neither hang nor fill either
            ' size list.
            SinColgarse(Sub() f.CmbPerfilImca.Text = "IPR-")
            Assert.Equal(0, f.ListBoxSistemaMetrico.Items.Count + f.ListBoxSistemaIngles.Items.Count)
        End Using
        ' perfilesAceroPath is shared, so it is saved here and restored in Finally, where later
        ' tests find the shipped book again.
        Dim ruta = FormEstructuraMetalica.perfilesAceroPath
        Try
            ' Points the path into a folder that does not exist, so the reference book cannot be
            ' opened.
            FormEstructuraMetalica.perfilesAceroPath = Path.Combine(Path.GetTempPath(), "no-hay", "Perfiles acero.xlsx")
            Using world As New World(AddressOf Libro)
                Dim f = Abrir()
                ' Without the book, typing a family name must still finish within the time limit
                ' and list no denominations.
                SinColgarse(Sub() f.CmbPerfilImca.Text = "IPR")
                Assert.Empty(f.ListBoxDenominacion.Items)
            End Using
        Finally
            FormEstructuraMetalica.perfilesAceroPath = ruta
        End Try
    End Sub

    <Fact>
    Public Sub PickingADenominationListsTheSizesOfItsFamily()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            Assert.Empty(Elegir(f, "HSS"))
            ' Picking HSS leaves "HSS-" in the combo, waiting for a size, and the form reads its
            ' sizes from the PTR sheet, as f.Hoja shows.
            Assert.Equal({"HSS-", "PTR"}, {f.CmbPerfilImca.Text, f.Hoja})
            Assert.Equal({"51x51x4.8", "76x76x6.4", "102x102x6.4", "152x152x6.4"}, f.ListBoxSistemaMetrico.Items.Cast(Of String)())
            Assert.Equal({"2x2x.188", "3x3x.250", "4x4x.250", "6x6x.250"}, f.ListBoxSistemaIngles.Items.Cast(Of String)())
            ' The reference book's lookup leaves Excel restored.
            world.ExcelRestaurado()
        End Using
    End Sub

    <Fact>
    Public Sub PickingASizeShowsItsWeightAndPerimeter()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            Assert.Empty(Elegir(f, "IPR", "200x15"))
            ' The combo shows denomination, dash, size. The weight and perimeter labels come from
            ' the reference book's row for that size.
            Assert.Equal({"IPR-200x15", "14.88", "0.7925"}, {f.CmbPerfilImca.Text, f.LblPeso.Text, f.LblPerimetro.Text})
            Assert.Empty(Elegir(f, "HSS", "4x4x.250"))
            ' Perimeter of a 4 in square tube: a 4 in side is 0.1016 m, and 4 × 0.1016 = 0.4064.
            Assert.Equal({"HSS-4x4x.250", "18.17", "0.4064"}, {f.CmbPerfilImca.Text, f.LblPeso.Text, f.LblPerimetro.Text})
            ' An equal angle's painted outline is 4 × its leg.
            Assert.Empty(Elegir(f, "L", "51x51x6.4"))
            ' A 2 in leg is 0.0508 m, and 4 × 0.0508 = 0.2032.
            Assert.Equal({"L-51x51x6.4", "4.75", "0.2032"}, {f.CmbPerfilImca.Text, f.LblPeso.Text, f.LblPerimetro.Text})
        End Using
    End Sub

    <Fact>
    Public Sub AfterOcultarTheRibbonListsTheVisibleSheetsAgainOnce()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            ' Presses Ocultar and then adds a fifth sheet after Pintura. Excel names it Hoja5.
            Assert.Empty(Clic(f.BtnOcultar))
            world.Book.Sheets.Add(After:=world.Book.Sheets("Pintura"))
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnEstructura")))
            ' Clicking the ribbon button twice must reuse the same form. Each sheet list must then
            ' hold the new sheet exactly once, not once per click.
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnEstructura")))
            Assert.Same(f, CuantificadorGDRibbon.myFormEstructuraMetalica)
            For Each lista In {f.CmbHojaA50, f.CmbHojaA36, f.CmbPerimetro}
                Assert.Equal({"A50", "A36", "Pintura", "Hoja5"}, lista.Items.Cast(Of String)())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AgregarEditarEliminarAndTheArrowsKeepTheProfileList()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            Agregar(f, "IPR", "200x15")
            Agregar(f, "HSS", "4x4x.250", "0,0,255")
            Agregar(f, "L", "2x2x.250")
            ' Each add moves to the new entry, so after three adds the third entry is current.
            Assert.Equal("3/3 L-2x2x.250 4.75", Estado(f))
            ' The right arrow wraps from the last entry to the first: 3 → 1.
            Clic(f.BtnPerfilRight)
            Assert.Equal("1/3 IPR-200x15 14.88", Estado(f))
            Clic(f.BtnPerfilLeft)
            ' The left arrow wraps too: 1 → 3 → 2.
            Clic(f.BtnPerfilLeft)
            Assert.Equal("2/3 HSS-4x4x.250 18.17", Estado(f))
            ' Each entry stores its own trace colour, and moving to an entry restores it; here the
            ' HSS entry brings back blue.
            Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), f.BtnColorTrazoSelect.BackColor.ToArgb())

            Elegir(f, "W", "8x10")
            f.TxtConsecutivo.Text = "7"
            ' Editar overwrites entry 2 in place. Moving away and back afterwards proves the new
            ' profile and consecutive 7 were stored rather than only shown.
            Assert.Empty(Clic(f.BtnEditar))
            Clic(f.BtnPerfilRight)
            Clic(f.BtnPerfilLeft)
            Assert.Equal({"2/3 W-8x10 14.88", "7"}, {Estado(f), f.TxtConsecutivo.Text})

            Assert.Empty(Clic(f.BtnEliminar))
            ' Deleting entry 2 leaves two entries and shows the first one.
            Assert.Equal("1/2 IPR-200x15 14.88", Estado(f))
            Clic(f.BtnPerfilLeft)
            Assert.Equal("2/2 L-2x2x.250 4.75", Estado(f))
            Clic(f.BtnEliminar)
            Clic(f.BtnEliminar)
            ' Deleting the last entry empties the counter labels and sets arregloPe back to
            ' Nothing.
            Assert.Equal("0/0  ", Estado(f))
            Assert.Null(MetalicStructureModule.arregloPe)
        End Using
    End Sub

    <Fact>
    Public Sub GuardarThenCargarAfterReopeningBringsTheListBack()
        Using world As New World(AddressOf Libro)
            Dim f = Abrir()
            ' Cargar with nothing saved gives exactly one message.
            Assert.Contains("No hay perfiles guardados", Clic(f.BtnCargar).Single())
            Elegir(f, "IPR", "310x38.7")
            f.TxtConsecutivo.Text = "5"
            Clic(f.BtnColorTrazoSelect, "color:0,128,0")
            ' The first entry is added by hand so it carries consecutive 5 and green. The second
            ' entry uses Agregar's default red.
            Assert.Empty(Clic(f.BtnAgregar))
            Agregar(f, "LI", "51x51x3.2")
            Assert.Contains("guardado", Clic(f.BtnGuardar).Single())
            ' Guardar must leave A50 as the active sheet.
            Assert.Equal("A50", world.Book.ActiveSheet.Name)
            f.Close()

            ' Abrir clears arregloPe, so the list can only come back from what Guardar wrote to
            ' the workbook.
            f = Abrir()
            ' The Configuracion sheet that Guardar writes is hidden, so it is left out of
            ' CmbPerimetro.
            Assert.Equal({"A50", "A36", "Pintura"}, f.CmbPerimetro.Items.Cast(Of String)())
            Assert.Empty(Clic(f.BtnCargar))
            ' Cargar restores the first entry's consecutive, colour and perimeter along with its
            ' profile.
            Assert.Equal({"1/2 IPR-310x38.7 38.69", "5", "1.2675"}, {Estado(f), f.TxtConsecutivo.Text, f.LblPerimetro.Text})
            Assert.Equal(Color.FromArgb(0, 128, 0).ToArgb(), f.BtnColorTrazoSelect.BackColor.ToArgb())
            Clic(f.BtnPerfilRight)
            Assert.Equal("2/2 LI-51x51x3.2 2.46", Estado(f))
            Assert.Equal(XLWorksheetVisibility.Hidden, world.Saved().Worksheet("Configuracion").Visibility)
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarWritesTheWeightAndSurfaceRowsAndLabelsTheDrawing()
        ' Tramo twice gives each of the two Cuantificar runs one 15-unit path.
        Using world As New World(AddressOf Libro, drawing:="", picks:=Tramo & Tramo)
            Dim f = Abrir()
            Agregar(f, "IPR", "200x15")
            f.CmbHojaA50.Text = "A50"
            f.CmbHojaA36.Text = "A36"
            f.CmbPerimetro.Text = "Pintura"
            f.ChkPerimetro.Checked = True
            ' The first run, with perimeter checked, writes weight to A50 and surface to Pintura.
            Assert.Empty(Clic(f.BtnCuantificar))
            f.CmbGrado.Text = "A-36"
            f.ChkPerimetro.Checked = False
            ' The second run uses grade A-36 with perimeter unchecked, so it writes only to A36.
            Assert.Empty(Clic(f.BtnCuantificar))

            ' 15 m × 14.88 kg/m × 1.05 and 15 m × 0.7925 m.
            Dim wb = world.Saved()
            ' Row 21 is the first data row, and each code ends with the consecutive (-1, -2). 15 ×
            ' 14.88 × 1.05 = 234.36 and 15 × 0.7925 = 11.8875. Pintura row 22 is empty because the
            ' second run wrote no surface.
            Assert.Equal({"plano.txt|IPR-200x15-1|234.36", "plano.txt|IPR-200x15-2|234.36", "plano.txt|IPR-200x15-1|11.8875", "||"},
                         {Fila(wb, "A50", 21), Fila(wb, "A36", 21), Fila(wb, "Pintura", 21), Fila(wb, "Pintura", 22)})
            Dim etiquetas = world.Acad.ActiveDocument.ModelSpace.Cast(Of AcadEntity)().OfType(Of AcadMText)().ToList()
            ' Each run labels the drawing with an MText reading "code (length)".
            Assert.Equal({"IPR-200x15-1 (15)", "IPR-200x15-2 (15)"}, etiquetas.Select(Function(m) m.TextString))
            Assert.All(etiquetas, Sub(m) Assert.Equal("GD-IPR-200x15", m.Layer))
            ' The label layer takes the profile's trace colour, red here.
            Assert.Equal(255, world.Acad.ActiveDocument.Layers.Item("GD-IPR-200x15").TrueColor.Red)
            ' The consecutive goes on, and the listed profile keeps it.
            Assert.Equal("3", f.TxtConsecutivo.Text)
            Clic(f.BtnPerfilRight)
            Assert.Equal("3", f.TxtConsecutivo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingEntryIsRefusedWithAMessageAndNothingIsPicked()
        ' A pick is queued, so if a refusal failed to stop the run, an entity would show up.
        Using world As New World(AddressOf Libro, drawing:="", picks:=Tramo)
            Dim f = Abrir()
            ' The checks run in order: profile, trace colour (for Agregar), A-50 sheet, perimeter
            ' sheet when the box is checked, trace colour, then numeric fields. Each refusal gives
            ' exactly one message.
            Assert.Contains("Falta el perfil", Clic(f.BtnCuantificar).Single())
            Assert.Contains("Falta el perfil", Clic(f.BtnAgregar).Single())
            Elegir(f, "IPR", "200x15")
            Assert.Contains("color del trazo", Clic(f.BtnAgregar).Single())
            Assert.Contains("grado A-50", Clic(f.BtnCuantificar).Single())
            f.CmbHojaA50.Text = "A50"
            f.ChkPerimetro.Checked = True
            Assert.Contains("perímetro", Clic(f.BtnCuantificar).Single())
            f.ChkPerimetro.Checked = False
            Assert.Contains("color del trazo", Clic(f.BtnCuantificar).Single())
            Clic(f.BtnColorTrazoSelect, "color:1,2,3")
            f.TxtDesperdicio.Text = "x"
            Assert.Contains("numéricos", Clic(f.BtnCuantificar).Single())
            ' No refused Agregar added an entry.
            Assert.Equal("0", f.LblPerfilCount.Text)
            Assert.Empty(world.Acad.ActiveDocument.ModelSpace.Cast(Of AcadEntity)())
            ' No refused Cuantificar wrote row 21.
            Assert.Equal("||", Fila(world.Saved(), "A50", 21))
        End Using
    End Sub

    <Fact>
    Public Sub RowsSkipFullBlocksTheScaleAppliesAndACancelledPickWritesNothing()
        Dim lleno = Sub(wb As XLWorkbook)
                        Libro(wb)
                        ' Filling D21:D64 makes rows 21 through 64 count as taken.
                        wb.Worksheet("A50").Range("D21:D64").Value = "x"
                    End Sub
        ' The first pick is cancelled, so the first Cuantificar gets no path.
        Using world As New World(lleno, drawing:="", picks:="cancel" & vbLf & Tramo)
            Dim f = Abrir()
            Agregar(f, "IPR", "200x15")
            f.CmbHojaA50.Text = "A50"
            f.TxtEscalaDWG.Text = "2"
            f.TxtDesperdicio.Text = "1"
            ' A cancelled pick writes nothing and leaves the consecutive at 1.
            Assert.Empty(Clic(f.BtnCuantificar))
            Assert.Equal("1", f.TxtConsecutivo.Text)
            Assert.Empty(Clic(f.BtnCuantificar))
            Dim wb = world.Saved()
            ' The row lands at 81 and row 65 stays blank. With scale 2 the 15-unit path counts as
            ' 30, and 30 × 14.88 = 446.4, so a waste of "1" leaves the weight unchanged.
            Assert.Equal({"||", "plano.txt|IPR-200x15-1|446.4"}, {Fila(wb, "A50", 65), Fila(wb, "A50", 81)})
            Assert.Equal("IPR-200x15-1 (30)", world.Acad.ActiveDocument.ModelSpace.Cast(Of AcadEntity)().OfType(Of AcadMText)().Single().TextString)
        End Using
    End Sub
End Class
