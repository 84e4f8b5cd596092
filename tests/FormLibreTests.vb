Imports System.Reflection
Imports Autodesk.AutoCAD.Interop.Common
Imports ClosedXML.Excel

''' <summary>FormLibre's jobs, driven through its controls as a user does, on the Excel and AutoCAD stand-ins.</summary>
Public Class FormLibreTests
    ''' <summary>Picks (0,0), (3,0), (3,4), then Esc: length 7, area 6.</summary>
    Private Const Triangulo = "point 0,0" & vbLf & "point 3,0" & vbLf & "point 3,4" & vbLf & "cancel" & vbLf
    ''' <summary>Polyline, circle (r 1), hatch (4 × 3), block reference and MText: entities 1 to 5.</summary>
    Private Const Plano = "polyline;0;0,0;3,0;3,4" & vbLf & "circle;0;10,10;1" & vbLf & "hatch;0;20,0;24,0;24,3;20,3" & vbLf &
        "block;0;30,0;PUERTA" & vbLf & "mtext;0;40,0;2.5;hola"

    ''' <summary>A workbook whose sheet Hoja1 holds the cells given as "D21=A-3".</summary>
    Private Shared Function Libro(ParamArray celdas() As String) As Action(Of XLWorkbook)
        ' The World runs this action on a new workbook. Each spec is split at "=": the text before
        ' it is the cell address and the text after it is the value, so "D21=A-3" puts A-3 in D21.
        Return Sub(wb)
                   Dim ws = wb.AddWorksheet("Hoja1")
                   For Each c In celdas
                       ws.Cell(c.Split("="c)(0)).Value = c.Split("="c)(1)
                   Next
               End Sub
    End Function

    ''' <summary>Opens the form from its ribbon button as on a fresh load of the add-in (the form's Shared
    ''' colour and saved prefixes start empty).</summary>
    Private Shared Function Abrir(Optional seen As List(Of String) = Nothing) As selvimex.FormLibre
        ' The form keeps its colour and saved prefixes in Shared fields, which outlive any one
        ' form instance. Clearing them through reflection stops a colour or prefix chosen in an
        ' earlier test from being brought back in a later one.
        Const Flags = BindingFlags.NonPublic Or BindingFlags.Static
        GetType(selvimex.FormLibre).GetField("selectedColor", Flags).SetValue(Nothing, Color.Empty)
        CType(GetType(selvimex.FormLibre).GetField("quantifiers", Flags).GetValue(Nothing), IList).Clear()
        ' Dialogs.Run gives back the texts of the dialogs shown while the action ran. The ribbon
        ' button opens the form, and the instance it opened is then read from the ribbon's Shared
        ' field.
        Dim s = Dialogs.Run(Sub() World.Click("BtnLibre"))
        If seen IsNot Nothing Then seen.AddRange(s)
        Return selvimex.CuantificadorGDRibbon.myFormLibre
    End Function

    ''' <summary>
    ''' The second argument of Dialogs.Run answers the colour dialog, as "color:r,g,b".
    ''' </summary>
    Private Shared Sub ElegirColor(f As selvimex.FormLibre, rgb As String)
        Dialogs.Run(Sub() f.btnCuantificadorLibreColorSelect.PerformClick(), "color:" & rgb)
    End Sub

    ''' <summary>Types the prefix, sets the other fields, clicks Cuantificar and answers every dialog with OK.</summary>
    Private Shared Function Cuantificar(f As selvimex.FormLibre, prefijo As String, Optional tipo As String = "Longitud",
                                        Optional precision As String = Nothing, Optional escala As String = "1",
                                        Optional elementos As String = "Unico", Optional consecutivo As String = Nothing,
                                        Optional tamano As String = "1") As List(Of String)
        ' The prefix is typed first because choosing a prefix brings back its saved type and its
        ' next number. The fields set after it then override the type, while TxtConsecutivo keeps
        ' the number the prefix gave unless one is passed.
        f.CmbEtiqueta.Text = prefijo
        f.CmbNoElementos.SelectedItem = elementos
        f.CmbCuantificar.SelectedItem = tipo
        If precision IsNot Nothing Then f.CmbPrecision.SelectedItem = precision
        If consecutivo IsNot Nothing Then f.TxtConsecutivo.Text = consecutivo
        f.TxtTamanoEtiqueta.Text = tamano
        f.TxtEscalaDWG.Text = escala
        Return Dialogs.Run(Sub() f.BtnCuantificar.PerformClick())
    End Function

    Private Shared Function Entidades(world As World) As List(Of AcadEntity)
        ' Every model-space entity, in the order the drawing holds them, including the labels and
        ' any copies the add-in made.
        Return world.Acad.ActiveDocument.ModelSpace.Cast(Of AcadEntity)().ToList()
    End Function

    ''' <summary>The labels the add-in drew ("prefix-n (value)").</summary>
    Private Shared Function Etiquetas(world As World) As List(Of AcadMText)
        ' The " (" test keeps only the add-in's labels. Plano's own MText "hola" is left out,
        ' since it has no " (".
        Return Entidades(world).OfType(Of AcadMText)().Where(Function(m) m.TextString.Contains(" (")).ToList()
    End Function

    ''' <summary>Columns C|D|E of the saved sheet's rows, from row 21 to the last one used.</summary>
    Private Shared Function Filas(world As World) As String()
        Dim ws = world.Saved().Worksheet("Hoja1")
        ' An empty sheet gives 0 here, so the range below is empty. If the last used row is 28,
        ' Range(21, 8) covers rows 21 to 28. Rows whose D cell is empty are skipped.
        Dim ultima = If(ws.LastRowUsed() Is Nothing, 0, ws.LastRowUsed().RowNumber())
        Return Enumerable.Range(21, Math.Max(0, ultima - 20)).Where(Function(r) Not ws.Cell(r, 4).IsEmpty()).
            Select(Function(r) r & ":" & ws.Cell(r, 3).GetString() & "|" & ws.Cell(r, 4).GetString() & "|" & ws.Cell(r, 5).GetString()).ToArray()
    End Function

    <Fact>
    Public Sub OpeningSetsTheCombosAndListsThePrefixesOfTheRowBlocks()
        Dim seen As New List(Of String)
        ' Z-1 in row 20, X-1 in row 65 and F-1 in row 127 lie outside the block rows, so their
        ' prefixes are not listed. A appears once although it is in three rows, and "C" counts as
        ' a prefix even without a number.
        Using world As New World(Libro("D20=Z-1", "D21=A-3", "D22=B-1", "D30=C", "D64=A-4", "D65=X-1", "D81=A-7", "D126=E-2", "D127=F-1"))
            Dim f = Abrir(seen)
            ' Opening the form shows no dialog at all.
            Assert.Empty(seen)
            Assert.True(f.Visible)
            Assert.Equal({"Unico", "Varios"}, f.CmbNoElementos.Items.Cast(Of String)())
            Assert.Equal({"0", "0.00", "0.000"}, f.CmbPrecision.Items.Cast(Of String)())
            Assert.Equal({"Unico", "Longitud", "0.00", "1", "1", "1"},
                         {f.CmbNoElementos.Text, f.CmbCuantificar.Text, f.CmbPrecision.Text, f.TxtTamanoEtiqueta.Text, f.TxtConsecutivo.Text, f.TxtEscalaDWG.Text})
            Assert.Equal({"A", "B", "C", "E"}, f.CmbEtiqueta.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAPrefixGivesTheNextNumberAndBringsBackItsColourAndType()
        ' A-900 in row 20 and A-500 in row 70 are outside the blocks. The next A number is
        ' therefore 7 + 1 = 8, not 901 or 501.
        Using world As New World(Libro("D20=A-900", "D21=A-3", "D22=B-1", "D70=A-500", "D81=A-7"))
            Dim f = Abrir()
            f.CmbEtiqueta.Text = "A"
            Assert.Equal("8", f.TxtConsecutivo.Text)
            ' A prefix with no rows starts at 1.
            f.CmbEtiqueta.Text = "Q"
            Assert.Equal("1", f.TxtConsecutivo.Text)

            ' B is saved blue/Superficie by a click (refused here by the label size, which still saves it).
            f.CmbEtiqueta.SelectedItem = "B"
            ElegirColor(f, "0,0,255")
            ' The label size "x" refuses the click with a single message, yet B is saved as blue
            ' with Superficie.
            Assert.Single(Cuantificar(f, "B", "Superficie", tamano:="x"))
            f.CmbEtiqueta.Text = "A"
            Assert.Equal("Longitud", f.CmbCuantificar.Text)
            ' A is given green so that the colour B brings back can be told apart from the one
            ' shown before.
            ElegirColor(f, "0,255,0")

            f.CmbEtiqueta.SelectedItem = "B"
            ' The refused click wrote no row, so B's next number is still B-1 + 1.
            Assert.Equal("2", f.TxtConsecutivo.Text)
            Assert.Equal("Superficie", f.CmbCuantificar.Text)
            Assert.Equal(Color.FromArgb(0, 0, 255).ToArgb(), f.btnCuantificadorLibreColorSelect.BackColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub UnicoMeasuresThePickedPolylineForEachTypePrecisionAndScale()
        ' √2 + 1 ≈ 2.414, which shows how each precision rounds.
        Dim fino = "point 0,0" & vbLf & "point 1,1" & vbLf & "point 1,0" & vbLf & "cancel" & vbLf ' length √2 + 1
        Using world As New World(Libro(), drawing:="", picks:=Triangulo & Triangulo & Triangulo & Triangulo & Triangulo & fino & fino & fino)
            Dim f = Abrir()
            ElegirColor(f, "255,0,0")
            ' Each step is type, precision (Nothing keeps the current one) and scale. The picks
            ' string holds one point sequence for each step, used in the same order.
            For Each paso In {({"Longitud", Nothing, "1"}), ({"Longitud", Nothing, "2"}), ({"Superficie", Nothing, "1"}), ({"Superficie", Nothing, "2"}), ({"Piezas", Nothing, "1"}),
                              ({"Longitud", "0", "1"}), ({"Longitud", "0.000", "1"}), ({"Longitud", "0.00", "1"})}
                Assert.Empty(Cuantificar(f, "P", paso(0), paso(1), paso(2)))
                Assert.True(f.Visible)
            Next
            ' Each of the eight labelled picks moved the number on by one, so the next is 9.
            Assert.Equal("9", f.TxtConsecutivo.Text)

            ' The scale multiplies length once, 7 × 2 = 14, and area by its square, 6 × 2² = 24.
            ' Piezas always gives 1, and precision "0" turns 2.414 into 2.
            Assert.Equal({"P-1 (7)", "P-2 (14)", "P-3 (6)", "P-4 (24)", "P-5 (1)", "P-6 (2)", "P-7 (2.41)", "P-8 (2.41)"}, Etiquetas(world).Select(Function(m) m.TextString))
            ' The label sits at the mean of the picked points.
            Assert.Equal({2, 1.333}, CType(Etiquetas(world)(0).InsertionPoint, Double()).Take(2).Select(Function(v) Math.Round(v, 3)))
            Dim lineas = Entidades(world).OfType(Of AcadLWPolyline)().ToList()
            Assert.Equal(8, lineas.Count)
            ' Only the two Superficie steps (3 and 4) close the polyline. Longitud and Piezas
            ' leave it open.
            Assert.Equal({False, False, True, True, False}, lineas.Take(5).Select(Function(p) p.Closed))
            ' The layer is "TELRANOR-" plus the prefix, and it holds the polylines and labels
            ' alike.
            Assert.All(Entidades(world), Sub(e) Assert.Equal("TELRANOR-P", e.Layer))
            Dim capa = world.Acad.ActiveDocument.Layers.Item("TELRANOR-P").TrueColor
            Assert.Equal({255, 0, 0}, {capa.Red, capa.Green, capa.Blue})

            ' Column C holds the drawing's name, D the label text, and E the value. With precision
            ' 0.000 the row keeps 2.414 where the label reads 2.41.
            Assert.Equal({"21:plano.txt|P-1|7", "22:plano.txt|P-2|14", "23:plano.txt|P-3|6", "24:plano.txt|P-4|24", "25:plano.txt|P-5|1",
                          "26:plano.txt|P-6|2", "27:plano.txt|P-7|2.414", "28:plano.txt|P-8|2.41"}, Filas(world))
        End Using
    End Sub

    <Fact>
    Public Sub VariosLabelsEachSelectedEntityAndAHatchHasNoLength()
        ' Each "select" line answers one click. Entities are 1 polyline, 2 circle (r 1), 3 hatch 4
        ' × 3, 4 block and 5 MText.
        Using world As New World(Libro(), drawing:=Plano, picks:="select 1,2,3,4,5" & vbLf & "select 1,2,3" & vbLf & "select 1,2" & vbLf & "select 1,3,2")
            Dim f = Abrir()
            ElegirColor(f, "0,128,0")
            Assert.Empty(Cuantificar(f, "V", "Piezas", elementos:="Varios"))
            ' Superficie on entities 1, 2 and 3 gives the triangle's 6, π × 1² ≈ 3.14 and 4 × 3 =
            ' 12.
            Assert.Empty(Cuantificar(f, "V", "Superficie", elementos:="Varios"))
            ' At scale 2, entity 1 gives open length 7 × 2 = 14 and the circle gives 2π × 2 ≈
            ' 12.56.
            Assert.Empty(Cuantificar(f, "V", "Longitud", escala:="2", elementos:="Varios"))
            ' Order 1, 3, 2 puts the hatch in the middle. Its message is the only dialog, and the
            ' circle after it is still labelled 6.28, so the loop goes on past the hatch.
            Dim hatch = Cuantificar(f, "V", "Longitud", elementos:="Varios")
            Assert.Single(hatch)
            Assert.EndsWith("No se puede obtener el perímetro de este elemento.", hatch(0))
            Assert.True(f.Visible)

            Dim rotulos = Etiquetas(world)
            Assert.Equal({"V-1 (1)", "V-2 (1)", "V-3 (1)", "V-4 (1)", "V-5 (1)", "V-6 (6)", "V-7 (3.14)", "V-8 (12)", "V-9 (14)", "V-10 (12.56)", "V-11 (7)", "V-12 (6.28)"},
                         rotulos.Select(Function(m) m.TextString))
            ' Each label sits at the entity's own point: first vertex, centre, middle of the hatch, insertion points.
            Assert.Equal({"0,0", "10,10", "22,1.5", "30,0", "40,0"}, rotulos.Take(5).Select(Function(m) CType(m.InsertionPoint, Double())(0) & "," & CType(m.InsertionPoint, Double())(1)))
            ' The originals move to the label's layer; their copies stay on layer 0.
            Dim todas = Entidades(world)
            Assert.All(todas.Take(5), Sub(e) Assert.Equal("TELRANOR-V", e.Layer))
            Assert.Equal(5, todas.Where(Function(e) e.Layer = "0").Count())

            Assert.Equal({"21:plano.txt|V-1|1", "22:plano.txt|V-2|1", "23:plano.txt|V-3|1", "24:plano.txt|V-4|1", "25:plano.txt|V-5|1",
                          "26:plano.txt|V-6|6", "27:plano.txt|V-7|3.14", "28:plano.txt|V-8|12", "29:plano.txt|V-9|14", "30:plano.txt|V-10|12.56",
                          "31:plano.txt|V-11|7", "32:plano.txt|V-12|6.28"}, Filas(world))
            ' The entities picked after the hatch are shown again too.
            Assert.All(Entidades(world), Sub(e) Assert.True(e.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub CroquisShowsTheCaptureErrorUnderMono()
        Using world As New World(Libro(), drawing:="")
            Dim f = Abrir()
            ' The dialog text starts with ": ", so its caption is empty.
            Dim seen = Dialogs.Run(Sub() f.BtnCroquis.PerformClick())
            Assert.Single(seen)
            Assert.StartsWith(": Error: ", seen(0))
            ' A failed capture adds no picture to the sheet.
            Assert.Equal(0, world.Saved().Worksheet("Hoja1").Pictures.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RefusalsShowTheirMessageAndWriteNothing()
        Using world As New World(Libro(), drawing:="", picks:=Triangulo)
            Dim f = Abrir()
            ' (The refused click still saves prefix N with no colour, so N is not used again below.)
            Assert.Equal({"Grupo CYBETRA: Debe seleccionar un color."}, Cuantificar(f, "N").Select(Function(s) s.TrimEnd()))
            ElegirColor(f, "255,0,0")
            Assert.Equal({"Grupo CYBETRA: Coloque un Prefijo de Etiqueta."}, Cuantificar(f, "").Select(Function(s) s.TrimEnd()))
            ' Eleven characters, one more than the ten allowed.
            Assert.Equal({"Grupo CYBETRA: La etiqueta no debe de exceder de diez caracteres."}, Cuantificar(f, "ABCDEFGHIJK").Select(Function(s) s.TrimEnd()))
            Assert.Equal({"Grupo CYBETRA: Debe de ser un valor numérico en Secuencial."}, Cuantificar(f, "P", consecutivo:="x").Select(Function(s) s.TrimEnd()))
            ' TxtConsecutivo still holds the "x" left by the call before, since Cuantificar writes
            ' it only when one is given. It is set back to 1 here so that the font-size check is
            ' reached.
            Assert.Equal({"Grupo CYBETRA: Debe de ser un valor numérico en Tamaño de Fuente."}, Cuantificar(f, "P", consecutivo:="1", tamano:="x").Select(Function(s) s.TrimEnd()))
            ' None of these refusals drew anything in AutoCAD.
            Assert.Empty(Entidades(world))

            ' The scale is read after the picks: the polyline is drawn, but it gets no label and no row.
            Assert.Equal({"Error: El valor de 'Escala DWG' no es un número válido."}, Cuantificar(f, "P", escala:="x"))
            Assert.True(f.Visible)
            world.ExcelRestaurado()
            Assert.Empty(Etiquetas(world))
            ' No label was made, so the number did not advance.
            Assert.Equal("1", f.TxtConsecutivo.Text)
            Assert.Empty(Filas(world))
        End Using
    End Sub

    <Fact>
    Public Sub WithAutoCadClosedCuantificarShowsItsMessageAndRestoresExcel()
        Using world As New World(Libro(), drawing:="", picks:=Triangulo & Triangulo)
            Dim f = Abrir()
            ElegirColor(f, "255,0,0")
            Assert.Empty(Cuantificar(f, "P"))
            Autodesk.AutoCAD.Interop.AcadApplication.Stop() ' the user closes AutoCAD
            For Each elementos In {"Unico", "Varios"}
                ' The form is opened again from the ribbon before each try, for Unico and for
                ' Varios alike.
                Dialogs.Run(Sub() World.Click("BtnLibre"))
                Dim seen = Cuantificar(f, "P", elementos:=elementos)
                Assert.Single(seen)
                Assert.Contains("verifique que la aplicación esté abierta", seen(0))
                world.ExcelRestaurado()
            Next
            ' Only the click made before AutoCAD closed left a row. Neither failed click wrote
            ' one.
            Assert.Equal({"21:plano.txt|P-1|7"}, Filas(world))
        End Using
    End Sub

    <Fact>
    Public Sub APrefixWithADashIsListedNumberedAndQuantified()
        Using world As New World(Libro("D21=A-B-1", "D22=A-B-2", "D23=A-1"), drawing:=Plano, picks:=Triangulo & "select 1,2")
            Dim f = Abrir()
            ' The prefix is what comes before the last dash: "A-B-1" gives A-B and "A-1" gives A.
            Assert.Equal({"A-B", "A"}, f.CmbEtiqueta.Items.Cast(Of String)())
            ' Setting the prefix shows no dialog. Its next number is A-B-2 + 1.
            Assert.Empty(Dialogs.Run(Sub() f.CmbEtiqueta.Text = "A-B"))
            Assert.Equal("3", f.TxtConsecutivo.Text)
            world.ExcelRestaurado()
            ElegirColor(f, "255,0,0")
            Assert.Empty(Cuantificar(f, "A-B"))
            Assert.Empty(Cuantificar(f, "A-B", elementos:="Varios"))
            ' Skip(3) passes over the three seeded rows. The Unico triangle gives 7, then Varios
            ' gives the polyline's 7 and the circle's 2π ≈ 6.28.
            Assert.Equal({"24:plano.txt|A-B-3|7", "25:plano.txt|A-B-4|7", "26:plano.txt|A-B-5|6.28"}, Filas(world).Skip(3))
            Assert.All(Entidades(world), Sub(e) Assert.True(e.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub RowsGoToTheFirstFreeRowOfTheBlocksAndNumbersFollowThePrefix()
        Using world As New World(Sub(wb)
                                     Dim ws = wb.AddWorksheet("Hoja1")
                                     ' Rows 21 to 64 hold A-1 to A-44, which fills the first
                                     ' block, so the next A number is 45.
                                     For r = 21 To 64 : ws.Cell(r, 4).Value = "A-" & (r - 20) : Next
                                     ws.Cell(20, 4).Value = "A-900" ' rows 19-20 are not read
                                     ws.Cell(70, 4).Value = "A-500" ' nor the rows between blocks
                                     ws.Cell(90, 4).Value = "B-60"  ' another prefix
                                     ws.Cell(81, 6).Value = 5       ' Ancho already filled
                                 End Sub, drawing:="", picks:=Triangulo)
            Dim f = Abrir()
            ElegirColor(f, "255,0,0")
            f.CmbEtiqueta.Text = "A"
            Assert.Equal("45", f.TxtConsecutivo.Text)
            Dim seen = Cuantificar(f, "A")
            Assert.Single(seen)
            ' The F cell of row 81 is already filled, which raises this warning. The row is
            ' written all the same, and the number still advances.
            Assert.EndsWith("La columna Ancho ya tiene datos, verifique.", seen(0))
            Assert.Equal("46", f.TxtConsecutivo.Text)
            Dim ws = world.Saved().Worksheet("Hoja1")
            ' The row goes to 81, the first row of the next block, and the 5 already in F is kept.
            Assert.Equal({"plano.txt", "A-45", "7", "5"}, {ws.Cell(81, 3).GetString(), ws.Cell(81, 4).GetString(), ws.Cell(81, 5).GetString(), ws.Cell(81, 6).GetString()})
            ' Rows 65 and 71, between blocks, stay empty.
            Assert.True(ws.Cell(65, 4).IsEmpty() AndAlso ws.Cell(71, 4).IsEmpty())
        End Using

        ' When every block row is taken, the sheet-full alert is shown and no row is written.
        Using world As New World(Sub(wb)
                                     Dim ws = wb.AddWorksheet("Hoja1")
                                     For r = 21 To 622
                                         ' (r − 19) Mod 62 < 46 fills rows 21–64, then 81–126,
                                         ' 143–188, and so on every 62 rows up to 577–622. Rows
                                         ' 65–80, 127–142 and the like are left empty, which
                                         ' matches the block layout the earlier tests rely on.
                                         If (r - 19) Mod 62 < 46 Then ws.Cell(r, 4).Value = "A-" & r
                                     Next
                                 End Sub, drawing:="", picks:=Triangulo)
            Dim f = Abrir()
            ElegirColor(f, "255,0,0")
            Dim seen = Cuantificar(f, "A")
            Assert.Single(seen)
            Assert.Contains("Se lleno la hoja y no se guardaron los datos", seen(0))
            ' Each value is "A-" plus its row, so the next number would be A-623. This checks that
            ' it was never written.
            Assert.DoesNotContain(Filas(world), Function(r) r.Contains("A-623"))
        End Using
    End Sub
End Class
