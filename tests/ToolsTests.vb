Imports ClosedXML.Excel

''' <summary>The sheet and generator tools, capture placement and the cinema-type dialog, run from the ribbon.</summary>
Public Class ToolsTests
    ' The drawing area N19:W64 at the stand-in's default sizes: columns of 48 pt, rows of 15 pt.
    Private Const AreaLeft As Double = 624, AreaTop As Double = 270, AreaWidth As Double = 480, AreaBottom As Double = 960

    ''' <summary>
    ''' Adds a blank PNG of w × h pixels and anchors it at cell. The tests' point sizes show 0.75 pt
    ''' per pixel, for example 320 × 460 px giving 240 × 345 pt.
    ''' </summary>
    Private Shared Sub Pic(ws As IXLWorksheet, name As String, w As Integer, h As Integer, cell As String)
        Dim ms As New MemoryStream()
        Using b As New Bitmap(w, h)
            b.Save(ms, Imaging.ImageFormat.Png)
        End Using
        ' Rewinds the stream, since AddPicture reads from the current position and Save leaves
        ' that at the end.
        ms.Position = 0
        ws.AddPicture(ms, Drawings.XLPictureFormat.Png, name).MoveTo(ws.Cell(cell))
    End Sub

    Private Shared Function Shapes(world As World) As List(Of Excel.Shape)
        ' Reads the active sheet's shapes through interop, in sheet order. Tests index into the
        ' result, for example s(0).
        Return CType(world.Book.ActiveSheet.Shapes, IEnumerable).Cast(Of Excel.Shape)().ToList()
    End Function

    ''' <summary>
    ''' Fails if a shape leaves the drawing area or two shapes overlap. The strict inequalities let
    ''' shapes share an edge.
    ''' </summary>
    Private Shared Sub InAreaWithoutOverlap(s As List(Of Excel.Shape))
        For Each a In s
            Assert.True(a.Left >= AreaLeft AndAlso a.Left + a.Width <= AreaLeft + AreaWidth AndAlso a.Top >= AreaTop AndAlso a.Top + a.Height <= AreaBottom, a.Name)
            For Each b In s.Where(Function(x) x IsNot a)
                Assert.False(a.Left < b.Left + b.Width AndAlso b.Left < a.Left + a.Width AndAlso a.Top < b.Top + b.Height AndAlso b.Top < a.Top + a.Height, a.Name & " / " & b.Name)
            Next
        Next
    End Sub

    Private Shared Function Values(ws As IXLWorksheet, col As String, n As Integer) As String()
        ' Reads cells 1 through n of column col as strings.
        Return Enumerable.Range(1, n).Select(Function(r) ws.Cell(col & r).GetString()).ToArray()
    End Function

    <Fact>
    Public Sub ElimFilaVDeletesTheRowsBlankInTheActiveColumnAndAutofits()
        Using world As New World(Sub(wb)
            Dim ws = wb.AddWorksheet("H")
            For r = 1 To 5
                ' ChrW(96 + r) gives "a" for r = 1, up to "e".
                ws.Cell(r, 1).Value = ChrW(96 + r)
                If r Mod 2 = 1 Then ws.Cell(r, 2).Value = "x" & r
            Next
            ' Row 3 moves up to row 2 after the deletions, so its height dropping below 40 shows
            ' the autofit ran.
            ws.Row(3).Height = 40
        End Sub)
            world.Book.ActiveSheet.Range("B1").Select()
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnElimFilas")))
            Dim ws = world.Saved().Worksheet("H")
            Assert.Equal({"a", "c", "e", ""}, Values(ws, "A", 4))
            Assert.Equal({"x1", "x3", "x5"}, Values(ws, "B", 3))
            Assert.True(ws.Row(2).Height < 40)
        End Using
    End Sub

    <Fact>
    Public Sub CheckSheetEmptyCountsValuesAndShapes()
        Using world As New World(Sub(wb)
            wb.AddWorksheet("Vacia")
            wb.AddWorksheet("Datos").Cell("C3").Value = 1
            Pic(wb.AddWorksheet("Imagen"), "lg1", 10, 10, "B2")
        End Sub)
            Dim answers As New List(Of String)
            For Each hoja In {"Vacia", "Datos", "Imagen"}
                world.Book.Sheets(hoja).Activate()
                answers.AddRange(Dialogs.Run(Sub() World.Click("BtnHojaVacia")))
            Next
            ' A picture alone counts as content, just as a value does.
            Assert.Equal({"Grupo CYBETRA: Hoja vacia", "Grupo CYBETRA: La hoja no esta vacia", "Grupo CYBETRA: La hoja no esta vacia"}, answers)
        End Using
    End Sub

    <Fact>
    Public Sub NombreHojaFGNumbersTheSheetsFromTheActiveOne()
        Using world As New World(Sub(wb)
            For Each n In {"S1", "S2", "S3", "S4"} : wb.AddWorksheet(n) : Next
        End Sub)
            world.Book.Sheets("S2").Activate()
            ' An empty prefix gives a single message and renames nothing.
            Assert.Equal(1, Dialogs.Run(Sub() World.Click("BtnNombrarHojas"), "text:").Count)
            Assert.Equal({"S1", "S2", "S3", "S4"}, world.Saved().Worksheets.Select(Function(w) w.Name))
            Dialogs.Run(Sub() World.Click("BtnNombrarHojas"), "text:H")
            ' Numbering starts at the active sheet S2 and runs to the last sheet; S1, before it,
            ' is untouched.
            Assert.Equal({"S1", "H1", "H2", "H3"}, world.Saved().Worksheets.Select(Function(w) w.Name))
            ' A rename that would repeat a name fails, and that sheet keeps its own.
            world.Book.Sheets("S1").Activate()
            ' Started from S1, renames to H1, H2 and H3 each hit an existing name and fail. The
            ' fourth sheet, H3, becomes H4.
            Dialogs.Run(Sub() World.Click("BtnNombrarHojas"), "text:H")
            Assert.Equal({"S1", "H1", "H2", "H4"}, world.Saved().Worksheets.Select(Function(w) w.Name))
        End Using
        Using world As New World(Sub(wb) wb.AddWorksheet("Unica"))
            Dim seen = Dialogs.Run(Sub() World.Click("BtnNombrarHojas"), "text:H")
            ' With one sheet, the prefix is asked for first and then refused.
            Assert.Equal({"Grupo CYBETRA: Indique letra o prefijo a usar!", "Grupo CYBETRA: Debe haber por lo menos dos hojas en el libro"}, seen)
            Assert.Equal("Unica", world.Saved().Worksheet(1).Name)
        End Using
    End Sub

    <Fact>
    Public Sub HojaZoomSetsTheZoomFromTheActiveSheetOnAndCancelChangesNothing()
        Using world As New World(Sub(wb)
            For Each n In {"S1", "S2", "S3"} : wb.AddWorksheet(n) : Next
        End Sub)
            world.Book.Sheets("S2").Activate()
            ' With no answer the dialog is cancelled and every zoom stays at 100.
            Dialogs.Run(Sub() World.Click("BtnZoom"))
            Assert.Equal({100, 100, 100}, world.Saved().Worksheets.Select(Function(w) w.SheetView.ZoomScale))
            Dialogs.Run(Sub() World.Click("BtnZoom"), "text:150")
            Dim saved = world.Saved()
            ' 150 applies to the active sheet and the sheets after it; S1 keeps 100 and S2 stays
            ' active.
            Assert.Equal({100, 150, 150}, saved.Worksheets.Select(Function(w) w.SheetView.ZoomScale))
            Assert.True(saved.Worksheet("S2").TabActive)
        End Using
    End Sub

    <Fact>
    Public Sub CambiarColorHojaColoursTheActiveTabAsChosen()
        Using world As New World(Sub(wb)
            wb.AddWorksheet("S1") : wb.AddWorksheet("S2")
        End Sub)
            world.Book.Sheets("S2").Activate()
            ' A cancelled ColorDialog leaves S2 with no tab colour.
            Dialogs.Run(Sub() World.Click("BtnColorHoja"), "Cancel")
            Assert.False(world.Saved().Worksheet("S2").TabColor.HasValue)
            ' Choosing a colour opens exactly one dialog and colours only the active sheet's tab.
            Assert.Single(Dialogs.Run(Sub() World.Click("BtnColorHoja"), "color:10,20,30"))
            Dim saved = world.Saved()
            Dim c = saved.Worksheet("S2").TabColor.Color
            Assert.Equal({10, 20, 30}, {CInt(c.R), CInt(c.G), CInt(c.B)})
            Assert.False(saved.Worksheet("S1").TabColor.HasValue)
        End Using
    End Sub

    Private Shared Sub DataSheet(wb As XLWorkbook, name As String, b16 As String)
        Dim ws = wb.AddWorksheet(name)
        ' Each cell holds "sheet-cell", so the summary shows exactly which cell each value came
        ' from.
        For Each c In {"B16", "B17", "C16", "K16", "C19", "I19", "C20", "I20"}
            ws.Cell(c).Value = name & "-" & c
        Next
        ' A B16 value overrides B16, and the summary then reads a different set of cells.
        If b16 IsNot Nothing Then ws.Cell("B16").Value = b16
        ' 2*21 evaluates to 42, the value expected in the summary's seventh column.
        ws.Cell("J625").FormulaA1 = "2*21"
    End Sub

    <Fact>
    Public Sub CrearResListsTheDataSheetsWithLinksBothWays()
        Using world As New World(Sub(wb)
            wb.AddWorksheet("Generales")
            wb.AddWorksheet("NUMGEN")
            DataSheet(wb, "A", Nothing)
            DataSheet(wb, "B", "FC")
            DataSheet(wb, "C", "ODB")
        End Sub)
            ' Generales and NUMGEN are not listed; the summary row for each data sheet is its
            ' index plus one.
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnResumen")))
            Dim saved = world.Saved()
            Dim res = saved.Worksheet(1)
            Assert.Equal("Resumen", res.Name)
            Assert.Equal("GENERADOR", res.Cell("B1").GetString())
            ' A sheet without a B16 value shows B16, B17, C16 and K16.
            Assert.Equal({"1", "A", "A-B16", "A-B17", "A-C16", "A-K16", "42"}, Values(res.Row(2), 7))
            ' With "FC" in B16, the row takes C19, I19, C20 and I20.
            Assert.Equal({"2", "B", "B-C19", "B-I19", "B-C20", "B-I20", "42"}, Values(res.Row(3), 7))
            Assert.Equal({"3", "C", "C-C19", "C-I19", "C-C20", "C-I20", "42"}, Values(res.Row(4), 7))
            Assert.Equal("", res.Cell("A5").GetString())
            For Each n In {"A", "B", "C"}
                Dim r = Array.IndexOf({"A", "B", "C"}, n) + 2
                ' Row r = position + 2. Resumen!B{r} links to the sheet's K6, and that K6 links
                ' back to Resumen!B{r}.
                Assert.Equal("'" & n & "'!K6", res.Cell("B" & r).Hyperlink.InternalAddress)
                Assert.Equal("Resumen!B" & r, saved.Worksheet(n).Cell("K6").Hyperlink.InternalAddress)
            Next
            Assert.Equal(XLWorksheetVisibility.Hidden, saved.Worksheet("NUMGEN").Visibility)
        End Using
    End Sub

    Private Shared Function Values(row As IXLRow, n As Integer) As String()
        Return Enumerable.Range(1, n).Select(Function(c) row.Cell(c).GetString()).ToArray()
    End Function

    <Fact>
    Public Sub CrearResRefreshClearsTheOldListAndSkipsExcludedSheets()
        Using world As New World(Sub(wb)
            Dim res = wb.AddWorksheet("Resumen")
            ' Leftover rows 2 to 6 must be cleared rather than partly overwritten.
            res.Range("A2:G6").Value = "viejo"
            wb.AddWorksheet("NUMGEN")
            wb.AddWorksheet("listas")
            DataSheet(wb, "A", Nothing)
        End Sub)
            World.Click("BtnResumen")
            Dim res = world.Saved().Worksheet("Resumen")
            ' Resumen stays the first sheet. listas and NUMGEN are skipped, so only A is listed.
            Assert.Equal(1, res.Position)
            Assert.Equal({"1", "A"}, Values(res.Row(2), 2))
            Assert.Equal({"", "", "", "", "", "", ""}, Values(res.Row(3), 7))
        End Using
    End Sub

    <Fact>
    Public Sub CreaPDFhojas2WritesOnePdfPerSheetWithItsComputedPrintArea()
        Using world As New World(Sub(wb)
            Dim res = wb.AddWorksheet("Resumen")
            res.Cell("C2").Value = "pdf-uno" : res.Cell("C3").Value = "pdf-dos" : res.Cell("C4").Value = "pdf-tres"
            wb.AddWorksheet("Generales").Cell("A1").Value = "generales"
            For Each n In {"H1", "H2", "H3"}
                Dim ws = wb.AddWorksheet(n)
                ' The marker cells sit on each side of the expected print-area edges, so the text
                ' in the PDF shows where the area ended.
                For Each c In {"A1", "L69", "A70", "X69", "X131", "X132", "L131"}
                    ws.Cell(c).Value = n & "-" & c
                Next
                ws.Cell("J66").Value = 1
            Next
            ' H2 holds five of the add-in's pictures (240 x 345 pt, 4 to a page: 2 pages) and one other.
            Dim h2 = wb.Worksheet("H2")
            ' Only CAP-GD-* and GD are counted, which makes five, so "Otra" adds no page.
            For Each p In {"CAP-GD-0", "CAP-GD-1", "CAP-GD-2", "CAP-GD-3", "GD", "Otra"}
                Pic(h2, p, 320, 460, "A200")
            Next
        End Sub)
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnPdf")))
            Assert.Equal({"pdf-dos.pdf", "pdf-tres.pdf", "pdf-uno.pdf"}, Directory.GetFiles(world.Folder, "*.pdf").Select(AddressOf Path.GetFileName).OrderBy(Function(f) f))
            Dim pdf = Function(f As String) File.ReadAllText(Path.Combine(world.Folder, f), Text.Encoding.GetEncoding(28591))
            Dim uno = pdf("pdf-uno.pdf"), dos = pdf("pdf-dos.pdf")
            ' H1 has no pictures: A1:L69 only.
            Assert.Contains("(H1-A1)", uno) : Assert.Contains("(H1-L69)", uno)
            Assert.DoesNotContain("H1-A70", uno) : Assert.DoesNotContain("H1-X69", uno)
            ' H2: A1:L69 and two image pages M1:X131.
            Assert.Contains("(H2-L69)", dos) : Assert.Contains("(H2-X131)", dos)
            ' Two image pages end at row 131. A70 and L131 lie outside both the sheet page and the
            ' image columns.
            Assert.DoesNotContain("H2-A70", dos) : Assert.DoesNotContain("H2-X132", dos) : Assert.DoesNotContain("H2-L131", dos)
            ' H3, with no pictures after H2, keeps to A1:L69: the grid is not carried over.
            Dim tres = pdf("pdf-tres.pdf")
            Assert.Contains("(H3-L69)", tres) : Assert.DoesNotContain("H3-X69", tres)
            Dim saved = world.Saved()
            ' Print areas set while exporting are cleared again on every sheet.
            Assert.All({"H1", "H2", "H3"}, Sub(n) Assert.Equal(0, saved.Worksheet(n).PageSetup.PrintAreas.Count()))
        End Using
    End Sub

    <Fact>
    Public Sub CreaPDFhojas2PrintsNoImagePageWithoutCountedPicturesAndAtMostTen()
        Using world As New World(Sub(wb)
            Dim res = wb.AddWorksheet("Resumen")
            res.Cell("C2").Value = "pdf-uno" : res.Cell("C3").Value = "pdf-dos" : res.Cell("C4").Value = "pdf-tres"
            For Each n In {"H1", "H2", "H3"}
                Dim ws = wb.AddWorksheet(n)
                For Each c In {"A1", "L69", "A70", "X69", "X627", "X628"}
                    ws.Cell(c).Value = n & "-" & c
                Next
                ws.Cell("J66").Value = 1
            Next
            ' One counted picture is enough to add an image page.
            Pic(wb.Worksheet("H1"), "CAP-GD-0", 320, 460, "A200")
            ' H2 holds a logo only; H3 eleven pictures of a page each (450 x 675 pt).
            Pic(wb.Worksheet("H2"), "lgLogo", 40, 40, "B2")
            For i = 1 To 11
                Pic(wb.Worksheet("H3"), "Imagen " & i, 600, 900, "A200")
            Next
        End Sub)
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnPdf")))
            Dim pdf = Function(f As String) File.ReadAllText(Path.Combine(world.Folder, f), Text.Encoding.GetEncoding(28591))
            Dim uno = pdf("pdf-uno.pdf"), dos = pdf("pdf-dos.pdf"), tres = pdf("pdf-tres.pdf")
            Assert.Contains("(H1-X69)", uno)
            Assert.Contains("(H2-L69)", dos) : Assert.DoesNotContain("H2-X69", dos) : Assert.DoesNotContain("H2-A70", dos)
            ' Eleven one-page pictures are capped at ten pages. The tested ends fit 62 rows per
            ' image page after the first: 69 + 9 × 62 = 627, and 69 + 62 = 131 for two pages. So
            ' X627 is printed and X628 is not.
            Assert.Contains("(H3-X627)", tres) : Assert.DoesNotContain("H3-X628", tres) : Assert.DoesNotContain("H3-A70", tres)
        End Using
    End Sub

    <Fact>
    Public Sub AbrirGeneradorSavesTheTemplateAsANewXlsmOrCancels()
        Using world As New World(Sub(wb) wb.AddWorksheet("H"))
            Dim plantilla = Path.Combine(world.Folder, "plantilla.xlsx")
            Using t As New XLWorkbook()
                t.AddWorksheet("Formato").Cell("A1").Value = "plantilla"
                t.SaveAs(plantilla)
            End Using
            Dim nuevo = Path.Combine(world.Folder, "nuevo.xlsm")

            ' Cancelling the open dialog does nothing.
            Assert.Single(Dialogs.Run(Sub() World.Click("BtnGenerador"), "Cancel"))
            Assert.Equal(1, world.App.Workbooks.Cast(Of Object)().Count())
            ' Cancelling the save dialog closes the template with the code's message.
            Dim seen = Dialogs.Run(Sub() World.Click("BtnGenerador"), "file:" & plantilla, "Cancel")
            ' The three dialogs are open, save (cancelled) and the code's message, and the
            ' template is closed again.
            Assert.Equal(3, seen.Count)
            Assert.EndsWith(": Se ha cancelado la creación del nuevo Generador", seen(2))
            Assert.Equal(1, world.App.Workbooks.Cast(Of Object)().Count())

            ' Picking both files opens two dialogs, leaves the new .xlsm active and copies the
            ' template's content into it.
            Assert.Equal(2, Dialogs.Run(Sub() World.Click("BtnGenerador"), "file:" & plantilla, "file:" & nuevo).Count)
            Assert.Equal("nuevo.xlsm", world.App.ActiveWorkbook.Name)
            Using hecho As New XLWorkbook(nuevo)
                Assert.Equal("plantilla", hecho.Worksheet("Formato").Cell("A1").GetString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CargarCtrlAvgOpensTheControlWorkbookOnceAndShowsGenerales()
        Using world As New World(Sub(wb) wb.AddWorksheet("H"))
            Dim root = Environment.GetEnvironmentVariable("SELVIMEX_DRIVE_ROOT")
            Try
                ' The environment variable is process-wide, so it is restored in Finally.
                Environment.SetEnvironmentVariable("SELVIMEX_DRIVE_ROOT", world.Folder)
                ' Recreates, under the test folder, the folder and file name the handler looks
                ' for.
                Directory.CreateDirectory(Path.Combine(world.Folder, "C", "TORBEREL"))
                Using ctrl As New XLWorkbook()
                    ctrl.AddWorksheet("Avance") : ctrl.AddWorksheet("Generales")
                    ctrl.SaveAs(Path.Combine(world.Folder, "C", "TORBEREL", "240628_ControlAvanceAUT7.xlsm"))
                End Using
                Assert.Empty(Dialogs.Run(Sub() World.Click("BtnCtrlAvance")))
                Assert.Equal("240628_ControlAvanceAUT7.xlsm", world.App.ActiveWorkbook.Name)
                ' Opening the workbook activates its Generales sheet.
                Assert.Equal("Generales", world.App.ActiveSheet.Name)
                ' Already open: nothing happens.
                world.Book.Activate()
                World.Click("BtnCtrlAvance")
                ' When the workbook is already open, it is neither reopened nor activated.
                Assert.Same(world.Book, world.App.ActiveWorkbook)
                Assert.Equal(2, world.App.Workbooks.Cast(Of Object)().Count())
            Finally
                Environment.SetEnvironmentVariable("SELVIMEX_DRIVE_ROOT", root)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ReAcomodaImagenScalesAndPlacesWidePicturesWithoutOverlap()
        Using world As New World(Sub(wb)
            Dim ws = wb.AddWorksheet("H")
            Pic(ws, "lgLogo", 40, 40, "B2")
            Pic(ws, "Imagen 1", 800, 200, "A100")
            Pic(ws, "GD", 800, 200, "A120")
            Pic(ws, "Imagen 3", 1000, 250, "A140")
        End Sub)
            ' Every picture except the logo is renamed CAP-GD-n in sheet order and sized to 99% of
            ' the area width.
            Assert.Empty(Dialogs.Run(Sub() World.Click("BtnAcomodar")))
            Dim s = Shapes(world)
            Assert.Equal({"lgLogo", "CAP-GD-0", "CAP-GD-1", "CAP-GD-2"}, world.Saved().Worksheet("H").Pictures.Select(Function(p) p.Name))
            ' The logo keeps its place at B2, whose left edge is 48 pt.
            Assert.Equal(48.0, s(0).Left)
            Assert.All(s.Skip(1), Sub(p) Assert.InRange(p.Width, AreaWidth * 0.99 - 1, AreaWidth * 0.99 + 1))
            InAreaWithoutOverlap(s.Skip(1).ToList())
        End Using
    End Sub

    <Fact>
    Public Sub ReAcomodaImagenScalesToA1sPercentage()
        Using world As New World(Sub(wb)
            Dim ws = wb.AddWorksheet("H")
            ' A1 holds the width percentage.
            ws.Cell("A1").Value = 50
            Pic(ws, "Imagen 1", 200, 100, "A100")
        End Sub)
            World.Click("BtnAcomodar")
            Dim p = Shapes(world).Single()
            ' 50% of 480 pt is 240 pt.
            Assert.Equal(AreaWidth * 0.5, p.Width, 0)
            ' The first picture goes at the area's top-left corner.
            Assert.Equal({AreaLeft, AreaTop}, {p.Left, p.Top})
        End Using
    End Sub

    <Fact>
    Public Sub AcomodarCapturaJudgesAWideSpotTakenByItsCentre()
        ' The copy of re_acomodarCaptura: a spot whose centre lies in a placed picture is taken.
        Using world As New World(Sub(wb)
            Dim ws = wb.AddWorksheet("H")
            ' The placed 600 × 160 px picture is 450 × 120 pt at the area's corner.
            Pic(ws, "CAP-GD-0", 600, 160, "N19")
            Pic(ws, "Nueva", 600, 160, "A100")
        End Sub)
            Dim nueva = Shapes(world)(1)
            ' At the corner, the new picture's centre falls inside the placed one, so the spot is
            ' refused.
            Assert.False(selvimex.AjustarCapturaModule.acomodarCaptura(nueva, AreaLeft, AreaTop, 1))
            ' 120 pt lower, the spot starts just below the placed picture and is accepted.
            Assert.True(selvimex.AjustarCapturaModule.acomodarCaptura(nueva, AreaLeft, AreaTop + 120, 1))
        End Using
    End Sub

    <Fact>
    Public Sub InsertaImagenPlacesAPastedPictureBesideThePlacedOnes()
        Using world As New World(Sub(wb)
            Dim ws = wb.AddWorksheet("H")
            Pic(ws, "GD", 400, 200, "N19")
            ' A1 = 99 makes the pasted picture 99% of the area width.
            ws.Cell("A1").Value = 99
        End Sub)
            ' Mono's clipboard keeps the bitmap itself, so it stays undisposed until pasted.
            Using b As New Bitmap(1000, 200)
                Clipboard.SetImage(b)
                world.Book.ActiveSheet.Range("B5").Select()
                world.Book.ActiveSheet.Paste()
            End Using
            ' World's constructor clears excelApp, so InsertaImagen needs it set here.
            selvimex.ProcessModule.excelApp = world.App
            selvimex.ScreenshotModule.InsertaImagen()
            Dim s = Shapes(world)
            ' The pasted picture is named GD, the same as the placed one.
            Assert.Equal({"GD", "GD"}, world.Saved().Worksheet("H").Pictures.Select(Function(p) p.Name))
            Assert.InRange(s(1).Width, AreaWidth * 0.99 - 1, AreaWidth * 0.99 + 1)
            InAreaWithoutOverlap(s)
        End Using
    End Sub

    <Fact>
    Public Sub TipoCineOpensWithItsListsAndAceptarClosesIt()
        Using world As New World(Sub(wb) wb.AddWorksheet("H"))
            World.Click("BtnTipoCine")
            Dim cine = Application.OpenForms.OfType(Of selvimex.FormAuxiliarForm1)().Single()
            Assert.Equal({"TRADICIONAL"}, cine.ComboBox1.Items.Cast(Of String)())
            ' ComboBox2 has 38 items, running from DEMOLICIONES to MANTENIMIENTO.
            Assert.Equal(38, cine.ComboBox2.Items.Count)
            Assert.Equal({"DEMOLICIONES", "MANTENIMIENTO"}, {CStr(cine.ComboBox2.Items(0)), CStr(cine.ComboBox2.Items(37))})
            ' CommandButton1 is Aceptar. It must dispose the form, so none stays open.
            cine.CommandButton1.PerformClick()
            Assert.True(cine.IsDisposed)
            Assert.Empty(Application.OpenForms.OfType(Of selvimex.FormAuxiliarForm1)())
        End Using
    End Sub
End Class
