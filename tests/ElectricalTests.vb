Imports System.Reflection
Imports ClosedXML.Excel
Imports selvimex

''' <summary>
''' FormInstalacionesElectricas with its pickers (FormAuxiliarForm2/3), driven as a user does, on a
''' workbook laid out as ElectricalInstallationModule expects, through the Excel and AutoCAD stand-ins.
''' </summary>
Public Class ElectricalTests
    ' A cédula as GenPre holds it (rows 2 to 11): label, last consecutive used, code, cable codes,
    ' cable counts, coca, number of cables, colour.
    Private Shared ReadOnly T As String() = {"T", "4", "D-100", ",C-1,C-2,", ",3,2,", ",1.5,0,", "2", "255", "0", "0"}
    ''' <summary>
    ''' Every list is comma-delimited with a leading and a trailing comma, so an empty list is a
    ''' lone comma; T's ",C-1,C-2," holds the two codes its cable count of 2 promises.
    ''' </summary>
    Private Shared ReadOnly L As String() = {"L", "0", "D-200", ",", ",", ",", "0", "0", "128", "0"}

    ''' <summary>
    ''' Four fixed visible sheets (X is the clean one), data sheets A1 (B16 = the cédula's code D-100)
    ''' and A2 (cable C-1); hidden GenPre, CatGeneral and listas with P_SEL, the key/code columns the
    ''' pickers search and the named ranges over the keys (CC.. in the workbook, CA.. on listas).
    ''' </summary>
    Private Shared Function Libro(cedulas As String()(), Optional pSel As Object = "D50", Optional genPre As Boolean = True) As Action(Of XLWorkbook)
        ' The builder is returned as an Action so World can run it on a fresh workbook, and tests
        ' can wrap it to change cells afterwards, as several below do.
        Return Sub(wb)
                   For Each n In {"Caratula", "Resumen", "Croquis", "X", "A1", "A2"}
                       wb.AddWorksheet(n)
                   Next
                   wb.Worksheet("A1").Cell("B16").Value = "D-100"
                   wb.Worksheet("A2").Cell("B16").Value = "C-1"
                   If genPre Then
                       Dim g = wb.AddWorksheet("GenPre")
                       For c = 0 To cedulas.Length - 1
                           ' Row 1 of column A holds the index of the last cédula column counted
                           ' from 0, and every other column holds its own index; {T, L} gives A1 =
                           ' 1 and B1 = 1, and the form then shows 2 cédulas.
                           g.Cell(1, c + 1).Value = If(c = 0, cedulas.Length - 1, c)
                           For r = 0 To 9
                               Dim v = cedulas(c)(r), n As Double
                               ' Text that parses as a number is stored as a number, the rest as
                               ' text through SetValue; the form reads both back, as the "5"
                               ' consecutive and the ",3,2," list in the first test show.
                               If Double.TryParse(v, n) Then g.Cell(r + 2, c + 1).Value = n Else g.Cell(r + 2, c + 1).SetValue(v)
                           Next
                       Next
                       g.Hide()
                   End If
                   Dim cat = wb.AddWorksheet("CatGeneral")
                   cat.Cell("B1").Value = "Codigo"
                   ' Codes go in column B and descriptions in column C, under the B1 header;
                   ' LastRowUsed().RowBelow() puts D-100 in row 2 through C-2 in row 5, leaving
                   ' row 6 free for a test to add.
                   For Each d In From x In {"D-100|Tubo conduit 1in", "D-200|Tubo conduit 2in", "C-1|Cable THW 12", "C-2|Cable THW 10"} Select x.Split("|"c)
                       Dim row = cat.LastRowUsed().RowBelow()
                       row.Cell(2).Value = d(0)
                       row.Cell(3).Value = d(1)
                   Next
                   cat.Hide()
                   Dim ls = wb.AddWorksheet("listas")
                   ' P_SEL picks which key lists the pickers show; per the theory below, "D50"
                   ' lists CC/CA, 101010201 lists CCS/CAS and 122 lists CCN/CAN.
                   ls.Cell("Z1").Value = pSel
                   ls.Cell("Z1").AddToNamed("P_SEL")
                   ' Each spec is name, column, then key/code pairs; the keys go down the named
                   ' column from row 2 and each code into the cell on its right.
                   For Each k In From x In {"CC|AD|TUBO 1|D-100|TUBO 2|D-200", "CCS|AO|GS TUBO|D-300", "CCN|BA|NDT TUBO|D-400",
                                            "CA|AJ|THW 12|C-1|THW 10|C-2", "CAS|AV|GS 12|C-3", "CAN|BG|NDT 12|C-4"} Select x.Split("|"c)
                       ' For "CC|AD|TUBO 1|D-100|TUBO 2|D-200": i = 2 writes AD2 = TUBO 1 and AE2
                       ' = D-100, and i = 4 writes AD3 = TUBO 2 and AE3 = D-200.
                       For i = 2 To k.Length - 1 Step 2
                           ls.Cell(i \ 2 + 1, k(1)).Value = k(i)
                           ls.Cell(i \ 2 + 1, k(1)).CellRight().Value = k(i + 1)
                       Next
                       ' The named range covers the key column only, rows 2 to k.Length \ 2
                       ' (AD2:AD3 for CC); names starting with CA, which includes CAS and CAN, are
                       ' scoped to listas, and the rest to the workbook.
                       ls.Range(k(1) & "2:" & k(1) & (k.Length \ 2)).AddToNamed(k(0), If(k(0).StartsWith("CA"), XLScope.Worksheet, XLScope.Workbook))
                   Next
                   ls.Hide()
               End Sub
    End Function

    ''' <summary>Runs action and asserts that it showed no dialog (no refusal, no error message).</summary>
    Private Shared Sub Haz(action As Action)
        Assert.Empty(Dialogs.Run(action))
    End Sub

    ''' <summary>Opens the form from its ribbon button. The module's cédulas are cleared first: they
    ''' outlive a workbook.</summary>
    Private Shared Function Abrir(w As World) As FormInstalacionesElectricas
        ElectricalInstallationModule.arregloCe = Nothing
        Haz(Sub() World.Click("BtnInstalaciones"))
        Return CuantificadorGDRibbon.myFormInstalacionElectrica
    End Function

    Private Shared Sub Handler(target As Object, name As String, e As EventArgs)
        ' The form's private MouseUp and KeyDown handlers cannot be raised from outside, so they
        ' are called by reflection with a Nothing sender and the given event args.
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {Nothing, e})
    End Sub

    ''' <summary>
    ''' Fills the three cable fields, then clicks the given button; the tests show CommandButton3
    ''' appending a cable, CommandButton6 replacing the shown one and CommandButton4 deleting it.
    ''' </summary>
    Private Shared Sub Cable(f As FormInstalacionesElectricas, boton As Button, codigo As String, Optional num As String = "1", Optional coca As String = "0")
        f.txtCableCodigo.Text = codigo
        f.txtCableNum.Text = num
        f.txtCablesCoca.Text = coca
        Haz(Sub() boton.PerformClick())
    End Sub

    Private Shared Function Textos(ParamArray c() As Control) As String()
        Return c.Select(Function(x) x.Text).ToArray()
    End Function

    Private Shared Function GenPre(w As World, ParamArray celdas() As String) As String()
        ' Reads the workbook through w.Saved(), so it sees only what the form has written, such as
        ' GenPre right after btnCedulaCrear or btnGuardar; the copy is disposed after each call.
        Using s = w.Saved()
            Return celdas.Select(Function(a) s.Worksheet("GenPre").Cell(a).GetString()).ToArray()
        End Using
    End Function

    Private Shared Function Plano(w As World) As String
        Return File.ReadAllText(Path.Combine(w.Folder, "plano.txt.out"))
    End Function

    ''' <summary>Row 21 of each sheet: AutoCAD document, label, E formula and its value, cable count.</summary>
    Private Shared Sub Filas(w As World, etiqueta As String, ParamArray esperado() As (Hoja As String, Formula As String, Valor As Double, Cables As Integer))
        ' Each entry names a sheet whose B16 code is one of the cédula's codes: A1 holds the duct
        ' D-100, A2 the cable C-1, and A3 is the sheet made for C-2.
        Using s = w.Saved()
            For Each e In esperado
                Dim r = s.Worksheet(e.Hoja).Row(21)
                ' The formula in E is (length*factor)+(coca*2); for a 20-unit run at factor 0.5,
                ' A2 with coca 1.5 gives (20*0.5)+(1.5*2) = 13.
                Assert.Equal({"plano.txt", etiqueta, e.Formula}, {r.Cell(3).GetString(), r.Cell(4).GetString(), r.Cell(5).FormulaA1.TrimStart("="c)})
                Assert.Equal(e.Valor, r.Cell(5).GetDouble(), 6)
                Assert.Equal(e.Cables, r.Cell(8).GetDouble())
            Next
            ' Every caller expects A3 to have been created with B16 = C-2, copied from the clean
            ' sheet X, while X itself stays untouched.
            Assert.Equal("C-2", s.Worksheet("A3").Cell("B16").GetString())
            Assert.True(s.Worksheet("X").Cell("D21").IsEmpty())
        End Using
    End Sub

    <Fact>
    Public Sub Abrir_CargaLasCedulasDeGenPre_YRechazaUnLibroSinGenPre()
        Using w As New World(Libro({T, L}))
            Dim f = Abrir(w)
            ' txtCedula1 and txtCable1 hold the counts (2 cédulas, 2 cables) and txtCedula2 and
            ' txtCable2 the shown position; the consecutive shown is the stored last one plus 1 (4
            ' + 1 = 5).
            Assert.Equal({"2", "1", "T", "5", "D-100", "2", "1", "C-1", "3", "1.5"},
                         Textos(f.txtCedula1, f.txtCedula2, f.txtCedulaEtiqueta, f.txtCedulaConsecutivo, f.txtCedulaCodigo, f.txtCable1, f.txtCable2, f.txtCableCodigo, f.txtCableNum, f.txtCablesCoca))
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), f.btnCedulaColor.BackColor.ToArgb())
        End Using
        Using w As New World(Libro({}, genPre:=False))
            ' Without a GenPre sheet the button shows only the incompatible-format message and
            ' nothing else.
            Dim seen = Dialogs.Run(Sub() World.Click("BtnInstalaciones"))
            Assert.Equal({"Formato Incompatible: El formato del libro no es un formato autorizado, no es posible ejecutar el cuantificador en este libro."}, seen)
        End Using
    End Sub

    <Fact>
    Public Sub Cedulas_CrearFlechasEditarYEliminar()
        Using w As New World(Libro({T}))
            Dim f = Abrir(w)
            f.txtCedulaEtiqueta.Text = "L"
            f.txtCedulaCodigo.Text = "D-200"
            ' Creating appends L as cédula 2 of 2 with no cables; GenPre is updated at once, A1 =
            ' 1 with column B holding L and D-200, before any Guardar.
            Haz(Sub() f.btnCedulaCrear.PerformClick())
            Assert.Equal({"2", "2", "0"}, Textos(f.txtCedula1, f.txtCedula2, f.txtCable1))
            Assert.Equal({"1", "L", "D-200"}, GenPre(w, "A1", "B2", "B4"))
            ' Up moves to the next position and wraps after the last, so from 2 of 2 it shows
            ' cédula 1; Down moves back and wraps to the last, returning to L.
            Haz(Sub() f.BtnCedulaUp.PerformClick())
            Assert.Equal({"1", "T", "5", "C-1"}, Textos(f.txtCedula2, f.txtCedulaEtiqueta, f.txtCedulaConsecutivo, f.txtCableCodigo))
            Haz(Sub() f.BtnCedulaDown.PerformClick())
            Assert.Equal({"2", "L", "1", ""}, Textos(f.txtCedula2, f.txtCedulaEtiqueta, f.txtCedulaConsecutivo, f.txtCableCodigo))
            ' Editar keeps in row 1 the last consecutive used, one less than the one shown.
            f.txtCedulaConsecutivo.Text = "7"
            f.txtCedulaCodigo.Text = "D-300"
            Haz(Sub() f.btnCedulaEditar.PerformClick())
            ' arregloCe is indexed (element, cédula), both from 0, with the elements in GenPre's
            ' row order (row = element + 2); typing 7 stores 6, the last consecutive used.
            Assert.Equal({"L", "6", "D-300"}, {0, 1, 2}.Select(Function(r) ElectricalInstallationModule.arregloCe(r, 1)))
            ' Deleting the selected last cédula shows the previous one and drops it from the list.
            Haz(Sub() f.btnCedulaEliminar.PerformClick())
            Assert.Equal({"1", "1", "T", "5", "D-100", "2"}, Textos(f.txtCedula1, f.txtCedula2, f.txtCedulaEtiqueta, f.txtCedulaConsecutivo, f.txtCedulaCodigo, f.txtCable1))
            ' After Guardar GenPre holds only T: A1 back to 0, and column B's label is cleared
            ' rather than left behind.
            Haz(Sub() f.btnGuardar.PerformClick())
            Assert.Equal({"0", "T", ""}, GenPre(w, "A1", "A2", "B2"))
        End Using
    End Sub

    <Fact>
    Public Sub Cedulas_SubirConEtiquetasRepetidasAvanza_YEliminarLaPrimeraMuestraLaSiguiente()
        Using w As New World(Libro({T, L, New String() {"T", "0", "D-300", ",", ",", ",", "0", "0", "0", "0"}}))
            Dim f = Abrir(w)
            ' Starting at 1 of 3, Up goes to 2 and then to 3, the second T; a third Up wraps to
            ' cédula 1.
            Haz(Sub() f.BtnCedulaUp.PerformClick())
            Haz(Sub() f.BtnCedulaUp.PerformClick())
            Assert.Equal({"3", "T", "D-300"}, Textos(f.txtCedula2, f.txtCedulaEtiqueta, f.txtCedulaCodigo))
            Haz(Sub() f.BtnCedulaUp.PerformClick())
            ' Deleting cédula 1 shows the one that takes its place, L, as 1 of 2.
            Haz(Sub() f.btnCedulaEliminar.PerformClick())
            Assert.Equal({"2", "1", "L", "D-200"}, Textos(f.txtCedula1, f.txtCedula2, f.txtCedulaEtiqueta, f.txtCedulaCodigo))
            Haz(Sub() f.btnGuardar.PerformClick())
            ' The columns shift left on save: T from D-300 moves into B, and column C is emptied.
            Assert.Equal({"1", "L", "T", "D-300", ""}, GenPre(w, "A1", "A2", "B2", "B4", "C2"))
        End Using
    End Sub

    <Fact>
    Public Sub Cables_CrearFlechasEditarEliminar_YRechazaComas()
        Using w As New World(Libro({T}))
            Dim f = Abrir(w)
            ' Reads cédula 0's cable codes, cable counts, coca values and number of cables
            ' (elements 3 to 6) straight from arregloCe.
            Dim listas = Function() {3, 4, 5, 6}.Select(Function(r) ElectricalInstallationModule.arregloCe(r, 0)).ToArray()
            ' Appending adds C-3 at the end of all three lists, raises the count to 3 and shows
            ' the new cable as 3 of 3.
            Cable(f, f.CommandButton3, "C-3", "4", "0.5")
            Assert.Equal({"3", "3"}, Textos(f.txtCable1, f.txtCable2))
            Assert.Equal({",C-1,C-2,C-3,", ",3,2,4,", ",1.5,0,0.5,", "3"}, listas())
            ' Cable navigation wraps like the cédulas': Down from 3 shows 2, then Up twice goes 2
            ' → 3 → 1.
            Haz(Sub() f.btnCablesDown.PerformClick())
            Assert.Equal({"2", "C-2", "2", "0"}, Textos(f.txtCable2, f.txtCableCodigo, f.txtCableNum, f.txtCablesCoca))
            Haz(Sub() f.btnCablesUp.PerformClick())
            Haz(Sub() f.btnCablesUp.PerformClick())
            Assert.Equal({"1", "C-1"}, Textos(f.txtCable2, f.txtCableCodigo))
            ' Replacing edits the shown position in place: C-1, 3, 1.5 become C-9, 5, 1 and the
            ' count stays 3.
            Cable(f, f.CommandButton6, "C-9", "5", "1")
            Assert.Equal({",C-9,C-2,C-3,", ",5,2,4,", ",1,0,0.5,", "3"}, listas())
            Haz(Sub() f.btnCablesDown.PerformClick())
            ' Down from 1 wraps to cable 3 (C-3); deleting it removes the third entry of each list
            ' and shows C-2 as 2 of 2.
            Haz(Sub() f.CommandButton4.PerformClick())
            Assert.Equal({"2", "2", "C-2"}, Textos(f.txtCable1, f.txtCable2, f.txtCableCodigo))
            Assert.Equal({",C-9,C-2,", ",5,2,", ",1,0,", "2"}, listas())
            ' Deleting the first cable shows the one that takes its place.
            Haz(Sub() f.btnCablesUp.PerformClick())
            Haz(Sub() f.CommandButton4.PerformClick())
            Assert.Equal({"1", "1", "C-2"}, Textos(f.txtCable1, f.txtCable2, f.txtCableCodigo))
            ' A comma in the code, the count or the coca would break the comma-delimited lists, so
            ' each gives its own message and adds nothing.
            For Each c In From x In {"C,4|1|0|El codigo no debe de contener comas (,)", "C-4|1,2|0|El numero de cables no debe de contener comas (,)", "C-4|1|0,5|La coca no debe de contener (,)"} Select x.Split("|"c)
                f.txtCableCodigo.Text = c(0)
                f.txtCableNum.Text = c(1)
                f.txtCablesCoca.Text = c(2)
                Dim seen = Dialogs.Run(Sub() f.CommandButton3.PerformClick())
                Assert.EndsWith(": " & c(3), seen.Single())
            Next
            ' After the three refusals the lists are as they were, with only C-2 left.
            Assert.Equal({",C-2,", ",2,", ",0,", "1"}, listas())
        End Using
    End Sub

    <Fact>
    Public Sub Guardar_Cargar_YCerrarGuardan()
        Using w As New World(Libro({T}))
            Dim f = Abrir(w)
            Cable(f, f.CommandButton3, "C-3")
            ' Guardar writes element 3 to A5 and element 6 to A8; A1 = 0 because T is the only
            ' cédula.
            Haz(Sub() f.btnGuardar.PerformClick())
            Assert.Equal({"0", ",C-1,C-2,C-3,", "3"}, GenPre(w, "A1", "A5", "A8"))
            Cable(f, f.CommandButton3, "C-4")
            ' Cargar reloads from GenPre, discarding the unsaved C-4: the count goes back to 3 and
            ' the first cable is shown.
            Haz(Sub() f.btnCargar.PerformClick())
            Assert.Equal({"3", "1", "C-1"}, Textos(f.txtCable1, f.txtCable2, f.txtCableCodigo))
            Cable(f, f.CommandButton3, "C-5")
            ' Closing the form saves as well, so C-5, added after Cargar, reaches GenPre with a
            ' count of 4.
            Haz(Sub() f.Close())
            Assert.Equal({",C-1,C-2,C-3,C-5,", "4"}, GenPre(w, "A5", "A8"))
        End Using
    End Sub

    <Theory>
    <InlineData("D50", "TUBO 2", "D-200", "THW 10", "C-2")>
    <InlineData(101010201, "GS TUBO", "D-300", "GS 12", "C-3")>
    <InlineData(122, "NDT TUBO", "D-400", "NDT 12", "C-4")>
    Public Sub Selectores_ListanSegunP_SEL_YEnterPoneElCodigo(pSel As Object, clave2 As String, codigo2 As String, clave3 As String, codigo3 As String)
        Using w As New World(Libro({T}, pSel))
            Dim f = Abrir(w)
            Dim enter As New KeyEventArgs(Keys.Enter)
            ' MouseUp on the duct code opens FormAuxiliarForm2; an unknown key shows a message and
            ' leaves it open, while a listed key fills txtCedulaCodigo and disposes the picker.
            Haz(Sub() Handler(f, "CeCodigo_MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Dim f2 = Application.OpenForms.OfType(Of FormAuxiliarForm2)().Single()
            Assert.Contains(clave2, f2.ComboBox1.Items.Cast(Of String)())
            f2.ComboBox1.Text = "NO EXISTE"
            Assert.Equal({"Grupo CYBETRA: La clave del ducto no existe en la lista"}, Dialogs.Run(Sub() Handler(f2, "ComboBox1_KeyDown", enter)))
            f2.ComboBox1.Text = clave2
            Haz(Sub() Handler(f2, "ComboBox1_KeyDown", enter))
            Assert.Equal(codigo2, f.txtCedulaCodigo.Text)
            Assert.True(f2.IsDisposed)
            ' The cable-code picker, FormAuxiliarForm3, works the same way, listing the CA set
            ' chosen by P_SEL and filling txtCableCodigo.
            Haz(Sub() Handler(f, "CaCodigo_MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Dim f3 = Application.OpenForms.OfType(Of FormAuxiliarForm3)().Single()
            Assert.Contains(clave3, f3.ComboBox1.Items.Cast(Of String)())
            f3.ComboBox1.Text = "NO EXISTE"
            Assert.Equal({"Grupo CYBETRA: La clave del alimentador no existe en la lista"}, Dialogs.Run(Sub() Handler(f3, "ComboBox1_KeyDown", enter)))
            f3.ComboBox1.Text = clave3
            Haz(Sub() Handler(f3, "ComboBox1_KeyDown", enter))
            Assert.Equal(codigo3, f.txtCableCodigo.Text)
            Assert.True(f3.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub Descripcion_DeCatGeneralONoEncontrada_YVuelveALaHojaActiva()
        Using w As New World(Libro({T}))
            Dim f = Abrir(w)
            f.txtCedulaCodigo.Text = "D-200"
            ' Setting either code field looks the code up in CatGeneral at once and shows the
            ' code, a new line and its description.
            Assert.Equal("D-200" & vbNewLine & "Tubo conduit 2in", f.lblDescripcion.Text)
            f.txtCableCodigo.Text = "Z-9"
            Assert.Equal("No se encontro el codigo en la base de datos (CatGeneral).", f.lblDescripcion.Text)
            ' The lookup must leave Caratula as the active sheet.
            Assert.Equal("Caratula", w.Book.ActiveSheet.Name)
        End Using
    End Sub

    <Fact>
    Public Sub Descripcion_ConUnCodigoNumericoEnCatGeneral_BuscaYAvisaSinError()
        Using w As New World(Sub(wb)
                                 Libro({T})(wb)
                                 ' A code stored as the number 1001 must still match the text
                                 ' "1001" typed in the form.
                                 wb.Worksheet("CatGeneral").Cell("B6").Value = 1001
                                 wb.Worksheet("CatGeneral").Cell("C6").Value = "Registro"
                             End Sub)
            Dim f = Abrir(w)
            f.txtCableCodigo.Text = "1001"
            Assert.Equal("1001" & vbNewLine & "Registro", f.lblDescripcion.Text)
            ' A miss after that numeric hit gives the not-found text with no error dialog.
            Haz(Sub() f.txtCableCodigo.Text = "Z-9")
            Assert.Equal("No se encontro el codigo en la base de datos (CatGeneral).", f.lblDescripcion.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarPlanta_RotulaLaPolilinea_EscribeFilas_CopiaLaHojaLimpia_YAvanza()
        ' An empty drawing plus three scripted points makes a polyline 0,0 → 10,0 → 10,10, 20
        ' units long, on layer GD-T in the cédula's colour 255,0,0.
        Using w As New World(Libro({T}), drawing:="", picks:="point 0,0" & vbLf & "point 10,0" & vbLf & "point 10,10")
            Dim f = Abrir(w)
            f.txtFactorDeEscala.Text = "0.5"
            Haz(Sub() f.btnCuantificarPlanta.PerformClick())
            Assert.Contains("1;polyline;GD-T;255,0,0;visible;0,0;10,0;10,10", Plano(w))
            ' The label T-5 (20) sits at the mean of the three points, about (6.67, 3.33), with
            ' size 30 when txtTamañoEtiqueta is left as it opens.
            Assert.Matches("2;mtext;GD-T;255,0,0;visible;6\.66+7,3\.3+5?;30;T-5 \(20\)", Plano(w))
            ' Length 20 times factor 0.5 gives 10 on every sheet, plus twice the coca of that
            ' sheet's code: A2's 1.5 adds 3.
            Filas(w, "T-5", ("A1", "(20*0.5)+(0*2)", 10, 1), ("A2", "(20*0.5)+(1.5*2)", 13, 3), ("A3", "(20*0.5)+(0*2)", 10, 2))
            Assert.Equal("6", f.txtCedulaConsecutivo.Text)
            Assert.Equal({"5"}, GenPre(w, "A3"))
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarPlanta_PorObjetos_RotulaConElTamanoDeSuFormulario()
        ' In Objetos mode an existing entity is picked: polyline 1 from 0,0 to 30,40, length 50,
        ' keeps its index and takes the cédula's layer and colour.
        Using w As New World(Libro({T}), drawing:="polyline;0;0,0;30,40", picks:="entity 1 15,20")
            Dim f = Abrir(w)
            f.CmbCuantificar.Text = "Objetos"
            f.txtTamañoEtiqueta.Text = "2"
            Haz(Sub() f.btnCuantificarPlanta.PerformClick())
            Assert.Contains("1;polyline;GD-T;255,0,0;visible;0,0;30,40", Plano(w))
            ' The label goes at the pick point, and size 2 makes it 60, twice the 30 of the other
            ' tests.
            Assert.Contains(";mtext;GD-T;255,0,0;visible;15,20;60;T-5", Plano(w))
            Filas(w, "T-5", ("A1", "(50*1)+(0*2)", 50, 1), ("A3", "(50*1)+(0*2)", 50, 2))
            Assert.Equal("6", f.txtCedulaConsecutivo.Text)
            Assert.Equal({"5"}, GenPre(w, "A3"))
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarPlanta_UnAnchoNumericoSeConservaYSeAvisa()
        Using w As New World(Sub(wb)
                                 Libro({T})(wb)
                                 ' A number already in A1's F21 is kept, and the click shows the
                                 ' Ancho warning; A3, newly copied, has F21 empty.
                                 wb.Worksheet("A1").Cell("F21").Value = 5
                             End Sub, drawing:="", picks:="point 0,0" & vbLf & "point 10,0")
            Dim f = Abrir(w)
            ' The row is still labelled T-5 and the consecutive still advances, so the warning
            ' does not stop the count.
            Assert.EndsWith("La columna Ancho ya tiene datos, verifique.", Dialogs.Run(Sub() f.btnCuantificarPlanta.PerformClick()).Single())
            Using s = w.Saved()
                Assert.Equal({"T-5", "5", "T-5", ""}, {s.Worksheet("A1").Cell("D21").GetString(), s.Worksheet("A1").Cell("F21").GetString(),
                                                       s.Worksheet("A3").Cell("D21").GetString(), s.Worksheet("A3").Cell("F21").GetString()})
            End Using
            Assert.Equal("6", f.txtCedulaConsecutivo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarAltura_EnVariosPuntos_MuestraElSiguienteConsecutivo_YEscNoLoCambia()
        ' Varios labels point after point until cancel: 5,5 takes T-5 and 6,6 takes T-6, so the
        ' form then shows 7.
        Using w As New World(Libro({T}), drawing:="", picks:="point 5,5" & vbLf & "point 6,6" & vbLf & "cancel")
            Dim f = Abrir(w)
            f.txtAlturaTuberia.Text = "2.5"
            f.CmbCuantificar.Text = "Varios"
            Haz(Sub() f.btnCuantificarAltura.PerformClick())
            Assert.Contains(";mtext;GD-T;255,0,0;visible;6,6;30;T-6 (2.5)", Plano(w))
            Assert.Equal("7", f.txtCedulaConsecutivo.Text)
            ' A second click must leave the consecutive at 7.
            Haz(Sub() f.btnCuantificarAltura.PerformClick())
            Assert.Equal("7", f.txtCedulaConsecutivo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarAltura_RotulaElPuntoConSuCirculo_YEscribeLaAltura()
        Using w As New World(Libro({T}), drawing:="", picks:="point 5,5")
            Dim f = Abrir(w)
            f.txtAlturaTuberia.Text = "2.5"
            f.txtTamañoEtiqueta.Text = "2"
            Haz(Sub() f.btnCuantificarAltura.PerformClick())
            ' Height mode labels the point with the typed height; size 2 gives 60.
            Assert.Contains("1;mtext;GD-T;255,0,0;visible;5,5;60;T-5 (2.5)", Plano(w))
            ' A circle centred on the same point carries 30, unchanged by the label size.
            Assert.Contains("2;circle;GD-T;255,0,0;visible;5,5;30", Plano(w))
            Filas(w, "T-5", ("A1", "(2.5*1)+(0*2)", 2.5, 1), ("A2", "(2.5*1)+(1.5*2)", 5.5, 3), ("A3", "(2.5*1)+(0*2)", 2.5, 2))
            Assert.Equal("6", f.txtCedulaConsecutivo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Color_PintaLaCapaYLaEtiqueta_YEditarLoGuarda()
        Using w As New World(Libro({T}), drawing:="", picks:="point 5,5")
            Dim f = Abrir(w)
            ' The second argument scripts the colour dialog's answer; that dialog is the single
            ' one seen, and its colour goes to the button.
            Assert.Single(Dialogs.Run(Sub() f.btnCedulaColor.PerformClick(), "color:10,20,30"))
            Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), f.btnCedulaColor.BackColor.ToArgb())
            Haz(Sub() f.btnCuantificarAltura.PerformClick())
            Assert.Contains("1;mtext;GD-T;10,20,30;visible;5,5", Plano(w))
            Haz(Sub() f.btnCedulaEditar.PerformClick())
            Haz(Sub() f.btnGuardar.PerformClick())
            ' Once Editar and Guardar are clicked, the colour from the button is saved into rows 9
            ' to 11 of GenPre (elements 7 to 9).
            Assert.Equal({"10", "20", "30"}, GenPre(w, "A9", "A10", "A11"))
        End Using
    End Sub

    <Fact>
    Public Sub CuantificarPlanta_PorObjetos_UnaTramaNoDejaOcultosLosSiguientes()
        ' Entity 1 is a hatch, which has no perimeter: it gives one message, yet the polyline
        ' picked next is still relabelled, coloured and numbered T-5.
        Using w As New World(Libro({T}), drawing:="hatch;0;0,0;10,0;10,10" & vbLf & "polyline;0;0,0;30,40", picks:="entity 1 5,5" & vbLf & "entity 2 15,20")
            Dim f = Abrir(w)
            f.CmbCuantificar.Text = "Objetos"
            Assert.EndsWith("No se puede obtener el perimetro de este elemento.", Dialogs.Run(Sub() f.btnCuantificarPlanta.PerformClick()).Single())
            Assert.Contains("2;polyline;GD-T;255,0,0;visible;0,0;30,40", Plano(w))
            Assert.Contains(";mtext;GD-T;255,0,0;visible;15,20;30;T-5", Plano(w))
            Assert.Equal("6", f.txtCedulaConsecutivo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectorDeDuctos_ElegirUnaClaveContenidaEnOtraPosteriorPoneSuCodigo()
        Using w As New World(Sub(wb)
                                 Libro({T})(wb)
                                 ' Overwrites row 3, so the keys become TUBO 1 and TUBO 10; TUBO 1
                                 ' is contained in the later TUBO 10.
                                 wb.Worksheet("listas").Cell("AD3").Value = "TUBO 10"
                                 wb.Worksheet("listas").Cell("AE3").Value = "D-110"
                             End Sub)
            Dim f = Abrir(w)
            Haz(Sub() Handler(f, "CeCodigo_MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            Dim f2 = Application.OpenForms.OfType(Of FormAuxiliarForm2)().Single()
            ' Choosing TUBO 1 by index must give its own code D-100, not that of the later key
            ' containing it.
            f2.ComboBox1.SelectedIndex = 0
            Haz(Sub() Handler(f2, "ComboBox1_KeyDown", New KeyEventArgs(Keys.Enter)))
            Assert.Equal("D-100", f.txtCedulaCodigo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Cuantificar_SinHojaLimpiaAvisa_YSinAutoCADSoloLoDice()
        Using w As New World(Libro({T}))
            Dim f = Abrir(w)
            f.txtAlturaTuberia.Text = "2.5"
            ' No sheet named Limpia exists, so both buttons show the clean-sheet warning before
            ' doing anything else.
            f.txtHojaExcelLimpia.Text = "Limpia"
            Dim aviso = "En el archivo de Excel no hay una hoja con el nombre " & vbNewLine & "indicado en el campo (Hoja de Excel limpia), cree" & vbNewLine & "una hoja limpia con el mismo nombre del campo."
            Assert.EndsWith(aviso, Dialogs.Run(Sub() f.btnCuantificarPlanta.PerformClick()).Single())
            Assert.EndsWith(aviso, Dialogs.Run(Sub() f.btnCuantificarAltura.PerformClick()).Single())
            ' AutoCAD not running: only its message, and nothing counted.
            f.txtHojaExcelLimpia.Text = "X"
            For Each boton In {f.btnCuantificarAltura, f.btnCuantificarPlanta}
                ' With no drawing argument AutoCAD is not running: each button shows only its
                ' start-up error and the consecutive stays at 5.
                Assert.StartsWith("Grupo CYBETRA: Ha ocurrido un error al inicializar la aplicación de AutoCAD", Dialogs.Run(Sub() boton.PerformClick()).Single())
                Assert.Equal("5", f.txtCedulaConsecutivo.Text)
                w.ExcelRestaurado()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UnErrorAlCuantificarOAlBuscarElConcepto_DevuelveExcelASuEstado()
        Using w As New World(Libro({T}))
            Dim f = Abrir(w)
            ' A consecutive that is not a number makes both buttons fail with the unknown-error
            ' message; the height is set again before each click.
            f.txtCedulaConsecutivo.Text = "x"
            For Each boton In {f.btnCuantificarPlanta, f.btnCuantificarAltura}
                f.txtAlturaTuberia.Text = "2.5"
                Assert.StartsWith("Error desconocido (!)", Dialogs.Run(Sub() boton.PerformClick()).Single())
                w.ExcelRestaurado()
            Next
        End Using
        Using w As New World(Sub(wb)
                                 Libro({T})(wb)
                                 ' Without CatGeneral the form is opened through Dialogs.Run
                                 ' directly rather than Abrir, so whatever opening shows is not
                                 ' asserted.
                                 wb.Worksheets.Delete("CatGeneral")
                             End Sub)
            ElectricalInstallationModule.arregloCe = Nothing
            ' Only the picker's MouseUp is checked: with CatGeneral gone it must fail with the
            ' unknown-error message.
            Dialogs.Run(Sub() World.Click("BtnInstalaciones"))
            Dim f = CuantificadorGDRibbon.myFormInstalacionElectrica
            Assert.StartsWith("Error desconocido (!)", Dialogs.Run(Sub() Handler(f, "CeCodigo_MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))).Single())
            w.ExcelRestaurado()
        End Using
    End Sub
End Class
