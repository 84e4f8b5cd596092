Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Microsoft.Office.Tools.Ribbon

Module ElectricalInstallationModule

#Region "Variables"

#Region "Instalaciones Electricas"

    ''' <summary>
    ''' Copied from the ribbon when the module is first used. If the form did not exist yet it stays
    ''' Nothing until InitializeFormIERReference runs, and DesConcepto is the only method here that
    ''' checks for that.
    ''' </summary>
    Public formIER As FormInstalacionesElectricas = CuantificadorGDRibbon.myFormInstalacionElectrica
    ''' <summary>
    ''' Schedule table with one column per schedule (zero-based, so column = txtCedula2 - 1). Row 0
    ''' is the label, 1 the last counter used, 2 the catalog code, 3 to 5 the comma lists of cable
    ''' codes, cable numbers and coca values, 6 the cable count, and 7 to 9 red, green and blue.
    ''' Example of rows 3 to 5 with two cables: ",C1,C2,", ",4,2,", ",0.5,0.3,".
    ''' </summary>
    Public arregloCe As String(,)
    Public ieArregloDat(2) As Double
    ''' <summary>
    ''' Current schedule color, set through EstablecerColorIER. New and edited schedules store it in
    ''' rows 7 to 9, and the measuring methods hand it to EstablecerColorAcad for the layer color.
    ''' </summary>
    Public ierColorR As Integer
    Public ierColorG As Integer
    Public ierColorB As Integer

#End Region

    ''' <summary>
    ''' SubeCe, BajaCe and CargaCe set this to False while they fill the form fields and back to
    ''' True when done, so a reader of the flag can tell those writes apart from typing.
    ''' </summary>
    Public textChangedFromUser As Boolean

#End Region

#Region "Functions"

    ''' <summary>
    ''' Refreshes formIER from the ribbon; it is needed when the form is created after the module's
    ''' fields were initialized.
    ''' </summary>
    Friend Sub InitializeFormIERReference()
        formIER = CuantificadorGDRibbon.myFormInstalacionElectrica
    End Sub

#Region "Instalaciones Electricas"

    ''' <summary>
    ''' Looks up a catalog code in the CatGeneral sheet and shows the code with its description
    ''' (column C) in lblDescripcion. Texto "a" takes the cable code field; any other value takes
    ''' the schedule code field. The active sheet is remembered by name and selected again at the
    ''' end, and CatGeneral is hidden again.
    ''' </summary>
    Public Sub DesConcepto(Texto As String)
        If formIER Is Nothing Then Exit Sub
        OptimizeCode()
        Dim hoja As String
        Dim totalHoja, i As Integer
        Dim buscaCod As String
        Dim ws As Object
        Dim totalDat As Object
        ws = excelApp.ActiveWorkbook
        If Texto = "a" Then
            buscaCod = formIER.txtCableCodigo.Text
        Else
            buscaCod = formIER.txtCedulaCodigo.Text
        End If
        Dim ActSht 'As Object
        ActSht = ws.ActiveSheet
        hoja = ws.ActiveSheet.Name

        ' Excel refuses to select a hidden sheet, so the sheet is made visible first and hidden
        ' again after the search.
        ws.Sheets("CatGeneral").Visible = True
        ws.Sheets("CatGeneral").Select
        ActSht = ws.Sheets("CatGeneral")
        ' Last used row of column B, found by jumping up from the sheet's bottom cell. Row 1 is
        ' treated as a header and skipped by the loop.
        totalDat = ActSht.Cells(ActSht.Rows.Count, "B")
        totalHoja = totalDat.End(Excel.XlDirection.xlUp).Row
        For i = 2 To totalHoja
            ' By its text: a numeric code's Value compared with text such as "D-100" raises.
            If ActSht.Cells(i, 2).Text = buscaCod Then
                formIER.lblDescripcion.Text = buscaCod & vbNewLine & ActSht.Cells(i, 3).Value
                ' Setting the counter to the bound makes Next step past it, so the search ends at
                ' the first match. Clearing buscaCod also keeps the not-found message from firing.
                i = totalHoja
                buscaCod = ""
            Else
                ' The not-found message is written only while checking the last row. With only the
                ' header row the loop never runs and the label keeps its old text.
                If i = totalHoja And buscaCod <> "" Then
                    formIER.lblDescripcion.Text = "No se encontro el codigo en la base de datos (CatGeneral)."
                End If
            End If
        Next i
        ws.Sheets("CatGeneral").Visible = False
        ws.Sheets(hoja).Select
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Keeps only the red, green and blue channels; the alpha channel is dropped.
    ''' </summary>
    Public Sub EstablecerColorIER(selectedColor As Color)
        ierColorR = selectedColor.R
        ierColorG = selectedColor.G
        ierColorB = selectedColor.B
    End Sub

    ''' <summary>
    ''' Appends a new schedule at column numeroCedula, which must equal the count before the call
    ''' (the new zero-based index), and selects it by setting txtCedula2 to the new count. Example:
    ''' with two schedules, numeroCedula 2 grows the table to upper bound 2, and both txtCedula1 and
    ''' txtCedula2 become 3.
    ''' </summary>
    Public Sub CrearCedula(numeroCedula As Integer)
        OptimizeCode()

        formIER.txtCedula1.Text = formIER.txtCedula1.Text + 1
        formIER.txtCedula2.Text = formIER.txtCedula1.Text

        ' When the count becomes 1 the table is rebuilt from scratch with one column, so
        ' numeroCedula must be 0 here. Any earlier contents are dropped.
        If formIER.txtCedula1.Text = 1 Then
            ReDim arregloCe(9, 0)
            arregloCe(0, numeroCedula) = formIER.txtCedulaEtiqueta.Text
            ' Counter 0 makes the first measurement use 1, because CargaCe and the navigation
            ' methods show the stored counter plus one.
            arregloCe(1, numeroCedula) = "0"
            arregloCe(2, numeroCedula) = formIER.txtCedulaCodigo.Text
            ' Each cable list starts as a single comma. CrearCable appends "item," so items always
            ' sit between commas, and ExtraerTexto, EditarCa and EliminarCa depend on that shape.
            arregloCe(3, numeroCedula) = ","
            arregloCe(4, numeroCedula) = ","
            arregloCe(5, numeroCedula) = ","
            ' A cable count of "0" makes the navigation methods blank the cable fields for this
            ' schedule.
            arregloCe(6, numeroCedula) = "0"
            arregloCe(7, numeroCedula) = ierColorR
            arregloCe(8, numeroCedula) = ierColorG
            arregloCe(9, numeroCedula) = ierColorB
        Else
            ReDim Preserve arregloCe(9, numeroCedula)
            arregloCe(0, numeroCedula) = formIER.txtCedulaEtiqueta.Text
            arregloCe(1, numeroCedula) = "0"
            arregloCe(2, numeroCedula) = formIER.txtCedulaCodigo.Text
            arregloCe(3, numeroCedula) = ","
            arregloCe(4, numeroCedula) = ","
            arregloCe(5, numeroCedula) = ","
            arregloCe(6, numeroCedula) = "0"
            arregloCe(7, numeroCedula) = ierColorR
            arregloCe(8, numeroCedula) = ierColorG
            arregloCe(9, numeroCedula) = ierColorB
        End If

        ' The cable fields are emptied, and the cable count and cable selection are reset to 0 for
        ' the new schedule.
        formIER.txtCableCodigo.Text = ""
        formIER.txtCableNum.Text = ""
        formIER.txtCablesCoca.Text = ""
        formIER.txtCable1.Text = 0
        formIER.txtCable2.Text = 0

        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Writes the whole table to the GenPre sheet so CargarCables can rebuild it from the workbook:
    ''' one column per schedule, with rows 2 to 11 holding table rows 0 to 9. arregloCe must hold at
    ''' least one column, since UBound fails on Nothing.
    ''' </summary>
    Public Sub GuardarDatosIER()
        OptimizeCode()
        Dim [iF] As Integer
        Dim ws As Object
        Dim aDoc As String
        ws = excelApp.ActiveWorkbook
        aDoc = ws.ActiveSheet.Name
        If ws.Sheets("GenPre").Visible = False Then
            ws.Sheets("GenPre").Visible = True
        End If

        ws.Sheets("GenPre").Select
        ' All cells are cleared first so columns of deleted schedules do not linger past the new
        ' last column.
        ws.Sheets("GenPre").Cells.Select
        excelApp.Selection.ClearContents

        For [iF] = 0 To UBound(arregloCe, 2)
            ws.ActiveSheet.Cells(1, [iF] + 1).Value = [iF]
            ws.ActiveSheet.Cells(2, [iF] + 1).Value = arregloCe(0, [iF])
            ws.ActiveSheet.Cells(3, [iF] + 1).Value = arregloCe(1, [iF])
            ws.ActiveSheet.Cells(4, [iF] + 1).Value = arregloCe(2, [iF])
            ws.ActiveSheet.Cells(5, [iF] + 1).Value = arregloCe(3, [iF])
            ws.ActiveSheet.Cells(6, [iF] + 1).Value = arregloCe(4, [iF])
            ws.ActiveSheet.Cells(7, [iF] + 1).Value = arregloCe(5, [iF])
            ws.ActiveSheet.Cells(8, [iF] + 1).Value = arregloCe(6, [iF])
            ws.ActiveSheet.Cells(9, [iF] + 1).Value = arregloCe(7, [iF])
            ws.ActiveSheet.Cells(10, [iF] + 1).Value = arregloCe(8, [iF])
            ws.ActiveSheet.Cells(11, [iF] + 1).Value = arregloCe(9, [iF])
        Next

        ' Row 1 holds each column's index, but A1 is then replaced by the last index. Three
        ' schedules leave 2 in A1, and CargarCables loops 0 To A1.
        ws.ActiveSheet.Cells(1, 1).Value = UBound(arregloCe, 2)
        ws.Sheets("GenPre").Visible = False
        ws.Sheets(aDoc).Select
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Measures by a typed height rather than by drawing. If the height field is numeric, it walks
    ''' the visible sheets and, on the one named in the clean-sheet field, runs AlturaIER with the
    ''' selected schedule's label and counter, then advances the counter field by one.
    ''' </summary>
    Public Sub CuantificarAltura()
        OptimizeCode()
        Dim Libro As Object
        Dim h As Excel.Worksheet
        Libro = excelApp.ActiveWorkbook
        ' An empty or non-numeric height only shows the warning at the end; nothing is drawn or
        ' written.
        If formIER.txtAlturaTuberia.Text <> "" And IsNumeric(formIER.txtAlturaTuberia.Text) = True Then
            Dim intOcultas As Integer = 0
            Dim hallada As Boolean = False
            Dim s As Excel.Worksheet
            ' The first pass only counts visible sheets, so the second pass can tell when it
            ' reaches the last one.
            For Each h In Libro.Worksheets
                With Libro.Sheets(h.Name)
                    If .Visible = True Then
                        intOcultas = intOcultas + 1
                    End If
                End With
            Next
            For Each h In Libro.Worksheets
                With Libro.Sheets(h.Name)
                    If .Visible = True Then
                        ' Each visible sheet is selected in turn. The clean sheet is therefore the
                        ' active one while AlturaIER runs, and the last visible sheet is active
                        ' afterwards.
                        Libro.Sheets(h.Name).Select
                        intOcultas = intOcultas - 1
                        If h.Name = formIER.txtHojaExcelLimpia.Text Then
                            hallada = True
                            AlturaIER(formIER.txtCedulaEtiqueta.Text, formIER.txtCedulaConsecutivo.Text, formIER.txtAlturaTuberia.Text, ieArregloDat)
                            ' The field is advanced after AlturaIER returns, and AlturaIER steps
                            ' it back by one wherever it advanced past the last number. After any
                            ' of its paths the field shows one past the last number used, or keeps
                            ' its old value when nothing was placed.
                            formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text + 1
                        Else
                            ' The warning appears only on the last visible sheet, and only when
                            ' no visible sheet before it was named as the clean-sheet field.
                            If intOcultas = 0 And Not hallada Then
                                MsgBox("En el archivo de Excel no hay una hoja con el nombre " & vbNewLine & "indicado en el campo (Hoja de Excel limpia), cree" & vbNewLine & "una hoja limpia con el mismo nombre del campo.")
                            End If
                        End If
                    End If
                End With
            Next
            ' From here to the end of the method errors are ignored, so a missing Excel window for
            ' AppActivate, or an error in DeOptimizeCode, passes silently.
            On Error Resume Next
            AppActivate("Microsoft Excel")
        Else
            MsgBox("Tiene que indicar un valor numérico.", MsgBoxStyle.Exclamation, "¡Alerta!")
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Places markers for a height measure in the AutoCAD drawing. Each picked point gets, on the
    ''' schedule's layer, an MText label with the schedule label, counter and rounded height, plus a
    ''' circle around it, and BuscandoDatos records the height in Excel. CmbCuantificar "Unico"
    ''' takes one point; any other value keeps taking points, one counter each, until picking raises
    ''' an error, for example when the user cancels.
    ''' </summary>
    Public Sub AlturaIER(perfil As String, conteo As Integer, altura As Double, datos() As Double)
        OptimizeCode()
        conectarAutoCAD()
        If acadApp Is Nothing Or acadDoc Is Nothing Then
            ' Nothing placed: back one, as at errores, since the caller advances it.
            formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text - 1
            DeOptimizeCode()
            Exit Sub
        End If
        Dim NewLayer As Object
        Dim acadLayo As Object
        acadLayo = acadDoc.ActiveLayout
        conectarAutoCAD()
        ' Sets colorAcad from the current schedule color; the new layer takes it as its true
        ' color.
        EstablecerColorAcad(ierColorR, ierColorG, ierColorB)
        acadLayo = acadDoc.ActiveLayout
        Dim wbLibro As Object
        Dim ws As Object

        wbLibro = excelApp.ActiveWorkbook
        ws = wbLibro.ActiveSheet
        Dim odName As String = ws.Name

        AppActivate(acadApp.Caption)

        Dim ctName As String = acadDoc.Name
        Dim ctActive As String = acadLayo.Name
        Dim ctPath As String = acadDoc.Path
        Dim pathCompleto As String = "G-CYBETRA\" & ctPath & "\" & ctName

        ' Right is asked for more characters than the label has, so the whole label is kept.
        ' Example: perfil "CE-1" gives Right("CE-1", 4 + 3) = "CE-1" and the layer "GD-CE-1".
        NewLayer = acadDoc.Layers.Add("GD-" & Right(perfil, Len(perfil) + InStr(perfil, "-")))
        NewLayer.Lineweight = 30
        NewLayer.TrueColor = colorAcad

        ' ActiveLayer is set by name through late binding because acadDoc is an Object.
        Call CallByName(acadDoc, "ActiveLayer", VbLet, NewLayer)

        Dim cord(2) As Double
        Dim ent As Object
        Dim m As Object
        m = acadDoc.Application.Preferences.User

        If formIER.CmbCuantificar.Text = "Unico" Then
            Dim pnt As Object
            pnt = acadDoc.Utility.GetPoint(, _
                        "Vertice: ")
            cord(0) = pnt(0)
            cord(1) = pnt(1)
            cord(2) = 0

            ' Label text example: perfil "CE", conteo 4 and altura 2.456 give "CE-4 (2.46)". The
            ' 30 is the text height before scaling.
            ent = acadDoc.ModelSpace.AddMText(cord, 30, perfil & "-" & conteo & " (" & Math.Round(altura, 2) & ")")

            Dim cir As Object
            ' The circle radius is the text height read before scaling, so the circle keeps that
            ' size when the text is scaled next.
            cir = acadDoc.ModelSpace.AddCircle(cord, ent.Height)

            ' The text is scaled about its insertion point by the label-size field, whose text is
            ' converted to the factor.
            ent.ScaleEntity(cord, formIER.txtTamañoEtiqueta.Text)

            acadApp.Visible = True
            acadApp.WindowState = 3

            ' BuscandoDatos writes the typed height, not a drawn length, into the matching sheets.
            BuscandoDatos(acadDoc.Name, altura, perfil & "-" & conteo, datos)
            ' Stores the counter just used in the selected schedule; the field itself is advanced
            ' by the caller.
            arregloCe(1, CInt(formIER.txtCedula2.Text - 1)) = formIER.txtCedulaConsecutivo.Text
        Else
            ' Repeat mode: every point reuses the same height in its label and in Excel, and each
            ' point gets its own counter.
            Dim ii As Integer
            ii = 0
            Do
                ' Any error inside the loop, not just a cancelled pick, jumps to errores and ends
                ' it.
                On Error GoTo errores
                Dim e As Object
                e = acadDoc.Utility.GetPoint(, "Vertice: ")
                cord(0) = e(0)
                cord(1) = e(1)
                cord(2) = 0
                ii = ii + 1
                Dim teN As Object
                teN = acadDoc.ModelSpace.AddMText(cord, 30, perfil & "-" & conteo & " (" & Math.Round(altura, 2) & ")")

                Dim c As Object
                c = acadDoc.ModelSpace.AddCircle(cord, teN.Height)

                teN.ScaleEntity(cord, formIER.txtTamañoEtiqueta.Text)

                acadApp.Visible = True
                acadApp.WindowState = 3

                BuscandoDatos(acadDoc.Name, altura, perfil & "-" & conteo, datos)
                arregloCe(1, CInt(formIER.txtCedula2.Text - 1)) = formIER.txtCedulaConsecutivo.Text
                conteo = conteo + 1
                formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text + 1
            Loop
errores:
            ' Back to the last one used, as in SiguientePuntoIER: the caller advances it once more.
            formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text - 1
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Counts the worksheets whose Visible equals True; hidden sheets are not counted.
    ''' BuscandoDatos uses the result as the base for new sheet names.
    ''' </summary>
    Public Function ObtenerTotalHojasVisibles() As Object
        Dim intOcultas As Integer = 0
        Dim Libro As Object
        Libro = excelApp.ActiveWorkbook
        For Each h As Object In Libro.Worksheets
            If h.Visible = True Then
                intOcultas = intOcultas + 1
            End If
        Next
        Return intOcultas
    End Function

    ''' <summary>
    ''' Records one measure in Excel. It writes first in every visible sheet whose B16 equals the
    ''' schedule code, then, for each cable of the selected schedule, in every visible sheet whose
    ''' B16 equals that cable's code. When no sheet matches a code, the clean sheet is copied right
    ''' after itself, the copy is renamed "A" &amp; (visible sheets - 3) with the code put in B16,
    ''' and the row is written there.
    ''' </summary>
    Public Sub BuscandoDatos(documentoAcad As String, largoLinea As Double, etiqueta As String, datos As Double())
        OptimizeCode()
        Dim totalHojas As Object
        totalHojas = ObtenerTotalHojasVisibles()

        Dim i As Integer
        Dim iCable As Integer
        Dim ocultas As Boolean
        Dim ws As Object
        Dim ActSht As Object
        Dim h As Excel.Worksheet
        Dim numCable(CInt(formIER.txtCable1.Text) - 1) As String
        Dim HojaLimpia As Object

        ws = excelApp.ActiveWorkbook
        ActSht = ws.ActiveSheet

        i = 0
        ocultas = 0

        HojaLimpia = ws.Sheets(formIER.txtHojaExcelLimpia.Text)

        ' i doubles as a flag: it holds the visible count and is cleared on any match, so a
        ' nonzero value afterwards means no sheet had the code.
        i = totalHojas
        For Each h In ws.Worksheets
            With ws.Sheets(h.Name)
                ' There is no Exit For, so when several visible sheets hold the code, each of them
                ' gets a row.
                If .Visible = True And .Cells(16, 2) = formIER.txtCedulaCodigo.Text Then
                    escribirDatosIER(documentoAcad, h.Name, largoLinea, etiqueta, 1, 0, datos)
                    i = 0
                End If
            End With
        Next

        ' Example: with 5 visible sheets and no match, the copy becomes "A2". The copy is the
        ' active sheet right after Copy, which is why ActiveSheet is the one renamed.
        If i <> 0 Then
            HojaLimpia.Copy(After:=HojaLimpia)
            ActSht = ws.Activesheet
            ActSht.Name = "A" & i - 3
            ws.Sheets("A" & i - 3).Cells(16, 2).Value = formIER.txtCedulaCodigo.Text
            escribirDatosIER(documentoAcad, "A" & i - 3, largoLinea, etiqueta, 1, 0, datos)
            HojaLimpia.Name = formIER.txtHojaExcelLimpia.Text
        End If

        ' One pass per cable, using the selected schedule's lists; with a cable count of 0 this
        ' loop does nothing.
        For iCable = 0 To CInt(formIER.txtCable1.Text) - 1
            i = ObtenerTotalHojasVisibles()
            ocultas = 0

            Dim buscaCa As String
            ' Takes cable item iCable + 1 of the code list, because ExtraerTexto counts items from
            ' 1.
            buscaCa = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), iCable + 1)
            For Each h In ws.Worksheets
                With ws.Sheets(h.Name)
                    If .Visible = True Then

                        ' Compared by displayed text here, whereas the schedule search above
                        ' compares the cell's value.
                        If .cells(16, 2).text = buscaCa Then

                            ' Cable rows take Numero from the number list and coca from the coca
                            ' list at the same position, converted from text by the call. The
                            ' schedule rows above always use 1 and 0.
                            escribirDatosIER(documentoAcad, h.Name, largoLinea, etiqueta, ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), iCable + 1), ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), iCable + 1), datos)
                            i = 0
                        End If
                    End If
                End With
            Next

            ' The visible count is read again on each pass, so sheets added for earlier codes move
            ' the name on. After "A2" for the schedule in a book with 5 visible sheets, the first
            ' new cable sheet is "A3".
            If i <> 0 Then
                If HojaLimpia Is Nothing Then
                    MsgBox("No se ha encontrado la hoja de Excel limpia, verifique el nombre de la hoja e intente nuevamente", MsgBoxStyle.Critical)
                    Exit Sub
                End If

                HojaLimpia.Copy(After:=HojaLimpia)
                ActSht = ws.Activesheet
                ActSht.Name = "A" & i - 3
                ws.Sheets("A" & i - 3).Cells(16, 2).Value = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), iCable + 1)
                escribirDatosIER(documentoAcad, "A" & i - 3, largoLinea, etiqueta, ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), iCable + 1), ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), iCable + 1), datos)
                OptimizeCode()
            End If
        Next

        DeOptimizeCode()
    End Sub

    Public Sub escribirDatosIER(documentoAutoCAD As String, Hoja As String, largo As Double, etiqueta As String, Numero As Integer, coca As Double, datos As Double())
        OptimizeCode()
        Dim Linea As Integer
        Dim Encontre As Boolean = False
        Dim wbLibro As Object
        Dim ActSht As Object
        wbLibro = excelApp.ActiveWorkbook
        ActSht = wbLibro.ActiveSheet
        ' The search starts at row 21, so the first block effectively covers rows 21 to 64.
        Linea = 21
        Do
            ' A row is free when column D is empty and the row lies in one of ten 46-row blocks
            ' that repeat every 62 rows, from 19-64 to 577-622. Rows between blocks are passed
            ' over.
            If wbLibro.Sheets(Hoja).Cells(Linea, 4).Value = "" And
            ((Linea >= 19 And Linea <= 64) Or
            (Linea >= 81 And Linea <= 126) Or
            (Linea >= 143 And Linea <= 188) Or
            (Linea >= 205 And Linea <= 250) Or
            (Linea >= 267 And Linea <= 312) Or
            (Linea >= 329 And Linea <= 374) Or
            (Linea >= 391 And Linea <= 436) Or
            (Linea >= 453 And Linea <= 498) Or
            (Linea >= 515 And Linea <= 560) Or
            (Linea >= 577 And Linea <= 622)) Then

                wbLibro.Sheets(Hoja).Cells(Linea, 3).Value = documentoAutoCAD
                wbLibro.Sheets(Hoja).Cells(Linea, 4).Value = etiqueta
                ' Example: largo 12.5, a scale factor field of 0.01 and coca 0.3 give
                ' "=(12.5*0.01)+(0.3*2)", which is 0.725; coca counts twice.
                wbLibro.Sheets(Hoja).Cells(Linea, 5).Formula = "=(" & largo & "*" & formIER.txtFactorDeEscala.Text & ")" & "+(" & coca & "*2)"
                wbLibro.Sheets(Hoja).Cells(Linea, 8).Value = Numero
                ' Each extra value is written only if it is nonzero and the cell is empty.
                ' Whenever the cell already shows text a warning is raised, even when the value is
                ' 0.
                If datos(0) <> 0 And wbLibro.Sheets(Hoja).Cells(Linea, 6).Text = "" Then
                    wbLibro.Sheets(Hoja).Cells(Linea, 6).Value = datos(0)
                Else
                    If wbLibro.Sheets(Hoja).Cells(Linea, 6).Text <> "" Then
                        MsgBox("La columna Ancho ya tiene datos, verifique.")
                    End If
                End If
                If datos(1) <> 0 And wbLibro.Sheets(Hoja).Cells(Linea, 7).Text = "" Then
                    wbLibro.Sheets(Hoja).Cells(Linea, 7).Value = datos(1)
                Else
                    If wbLibro.Sheets(Hoja).Cells(Linea, 7).Text <> "" Then
                        MsgBox("La columna Alto ya tiene datos, verifique.")
                    End If
                End If
                If datos(2) <> 0 And wbLibro.Sheets(Hoja).Cells(Linea, 9).Text = "" Then
                    wbLibro.Sheets(Hoja).Cells(Linea, 9).Value = datos(2)
                Else
                    If wbLibro.Sheets(Hoja).Cells(Linea, 9).Text <> "" Then
                        MsgBox("La columna Factor ya tiene datos, verifique.")
                    End If
                End If
                ' Jumping to 622 lets the increment below reach 623, which ends the loop after the
                ' first write.
                Linea = 622
                Encontre = True
            Else
                ' Reached only when the scan hits row 622 without finding a free row. Nothing is
                ' written, and the user is told to switch sheets.
                If Encontre = False And Linea = 622 Then
                    MsgBox(" **** ALERTA **** " & vbNewLine & " Hoja:  " & Hoja & " " & vbNewLine & " Se lleno la hoja y no se guardaron los datos, cambie de hoja o no se guardaran los siguientes datos.", MsgBoxStyle.OkOnly)
                End If
            End If
            Linea = Linea + 1
        Loop While Linea <= 622
    End Sub

    ''' <summary>
    ''' Returns item posicion (counted from 1) of a list shaped like ",a,b,c,". p2 ends on the comma
    ''' before the item, and the text up to the next comma is returned. Example: ",A,B," with
    ''' posicion 2 stops at the comma in position 3, leaves "B," and returns "B".
    ''' </summary>
    Public Function ExtraerTexto(cadena As String, posicion As Integer) As String
        OptimizeCode()
        Dim sCaracter As String
        Dim p1, p2 As Integer

        sCaracter = ","
        p1 = 1
        ' Each pass moves to the next comma. A position past the last item makes InStr return 0,
        ' so p2 becomes 0 and the whole list is used, which gives the text before its first comma
        ' (empty for lists built here).
        For i = 0 To posicion - 1
            p2 = InStr(p1, cadena, sCaracter)
            p1 = InStr(p1, cadena, sCaracter) + 1
        Next

        p1 = 1
        Dim s As String
        s = Right(cadena, Len(cadena) - p2)
        ' The item must be followed by a comma; without one InStr gives 0 and Left receives -1,
        ' which raises.
        ExtraerTexto = Left(s, InStr(s, sCaracter) - 1)
        DeOptimizeCode()
    End Function

    ''' <summary>
    ''' Removes the selected schedule (txtCedula2) from the table; numeroCedula is the count before
    ''' the removal. When none remain the table becomes Nothing and the form is reset; otherwise the
    ''' later columns move left and CargaCe shows the new selection.
    ''' </summary>
    Public Sub EliminarCedula(numeroCedula As Integer)
        OptimizeCode()
        formIER.txtCedula1.Text = formIER.txtCedula1.Text - 1

        If formIER.txtCedula1.Text = 0 Then
            arregloCe = Nothing
            formIER.txtCedula2.Text = 0
            formIER.txtCedulaEtiqueta.Text = ""
            formIER.txtCedulaConsecutivo.Text = ""
            formIER.txtCedulaCodigo.Text = ""
            formIER.btnCedulaColor.BackColor = Color.FromArgb(240, 240, 240)
            ' The reset color is the same light grey as the button, so a schedule created next
            ' stores it unless another color is picked.
            EstablecerColorIER(Color.FromArgb(240, 240, 240))
        Else
            Dim iX As Integer
            ' numeroCedula is the count before deleting. Columns from the selected schedule up to
            ' numeroCedula-1 move one place left, then the array is cut to upper bound
            ' numeroCedula-2, and the previous schedule (or the first) is shown.
            For iX = CInt(formIER.txtCedula2.Text) - 1 To numeroCedula - 1
                If iX < numeroCedula - 1 Then
                    arregloCe(0, iX) = arregloCe(0, iX + 1)
                    arregloCe(1, iX) = arregloCe(1, iX + 1)
                    arregloCe(2, iX) = arregloCe(2, iX + 1)
                    arregloCe(3, iX) = arregloCe(3, iX + 1)
                    arregloCe(4, iX) = arregloCe(4, iX + 1)
                    arregloCe(5, iX) = arregloCe(5, iX + 1)
                    arregloCe(6, iX) = arregloCe(6, iX + 1)
                    arregloCe(7, iX) = arregloCe(7, iX + 1)
                    arregloCe(8, iX) = arregloCe(8, iX + 1)
                    arregloCe(9, iX) = arregloCe(9, iX + 1)
                End If
            Next
            ' Example: three schedules with the second selected. Column 2 moves into column 1, the
            ' table is cut to upper bound 1, and the selection becomes 1.
            ReDim Preserve arregloCe(9, numeroCedula - 2)
            If formIER.txtCedula2.Text > 1 Then formIER.txtCedula2.Text = formIER.txtCedula2.Text - 1
            CargaCe()
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Appends a cable to the selected schedule. Each of the three fields is added, with a trailing
    ''' comma, to its list, the cable count rises by one, and the new cable is selected.
    ''' </summary>
    Public Sub CrearCable()
        OptimizeCode()
        Dim codigoC As Integer = InStr(formIER.txtCableCodigo.Text, ",")
        Dim NCable As Integer = InStr(formIER.txtCableNum.Text, ",")
        Dim CocaC As Integer = InStr(formIER.txtCablesCoca.Text, ",")
        ' Commas separate list items, so a field containing one would break later reads and edits
        ' of that list. Such input is rejected and nothing changes.
        If codigoC <> 0 Then
            MsgBox("El codigo no debe de contener comas (,)")
        ElseIf NCable <> 0 Then
            MsgBox("El numero de cables no debe de contener comas (,)")
        ElseIf CocaC <> 0 Then
            MsgBox("La coca no debe de contener (,)")
        Else

            formIER.txtCable1.Text = formIER.txtCable1.Text + 1
            formIER.txtCable2.Text = formIER.txtCable1.Text

            ' Example: ",A," and code "B" give ",A,B,"; + joins the two strings before & adds the
            ' comma.
            arregloCe(3, formIER.txtCedula2.Text - 1) = arregloCe(3, formIER.txtCedula2.Text - 1) + formIER.txtCableCodigo.Text & ","
            arregloCe(4, formIER.txtCedula2.Text - 1) = arregloCe(4, formIER.txtCedula2.Text - 1) + formIER.txtCableNum.Text & ","
            arregloCe(5, formIER.txtCedula2.Text - 1) = arregloCe(5, formIER.txtCedula2.Text - 1) + formIER.txtCablesCoca.Text & ","
            ' Row 6 mirrors the cable count field so navigation can tell whether the schedule has
            ' cables.
            arregloCe(6, formIER.txtCedula2.Text - 1) = formIER.txtCable1.Text
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Drops the selected cable from the selected schedule and refills the cable fields.
    ''' </summary>
    Public Sub EliminarCable()
        OptimizeCode()
        formIER.txtCable1.Text = formIER.txtCable1.Text - 1
        arregloCe(6, formIER.txtCedula2.Text - 1) = formIER.txtCable1.Text
        ' Removes the entry at the selected cable position (txtCable2) from all three lists, then
        ' selects the previous cable (the new first one when the first is removed).
        arregloCe(3, formIER.txtCedula2.Text - 1) = EliminarCa(arregloCe(3, formIER.txtCedula2.Text - 1), "", formIER.txtCable2.Text)
        arregloCe(4, formIER.txtCedula2.Text - 1) = EliminarCa(arregloCe(4, formIER.txtCedula2.Text - 1), "", formIER.txtCable2.Text)
        arregloCe(5, formIER.txtCedula2.Text - 1) = EliminarCa(arregloCe(5, formIER.txtCedula2.Text - 1), "", formIER.txtCable2.Text)
        ' Example: cables ",A,B,C," with the third selected become ",A,B,", and the selection
        ' moves to 2, showing B. Removing the only cable leaves "," with both counters at 0.
        If formIER.txtCable2.Text > 1 Or formIER.txtCable1.Text = 0 Then formIER.txtCable2.Text = formIER.txtCable2.Text - 1

        ' A count below zero, from removing when there were no cables, is handled like zero: the
        ' fields are blanked.
        If formIER.txtCable1.Text < 0 Then
            formIER.txtCableCodigo.Text = ""
            formIER.txtCableNum.Text = ""
            formIER.txtCablesCoca.Text = ""
        ElseIf formIER.txtCable1.Text = 0 Then
            formIER.txtCableCodigo.Text = ""
            formIER.txtCableNum.Text = ""
            formIER.txtCablesCoca.Text = ""
        Else
            formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Same split as EditarCa, with the replacement but not the comma after it. Example: ",A,B,C,"
    ''' with posicion 2 and "" gives ",A," &amp; "C," = ",A,C,"; empty items elsewhere are kept.
    ''' </summary>
    Public Function EliminarCa(cadena As String, nuevaCadena As String, posicion As Integer) As String
        OptimizeCode()
        Dim sCaracter As String
        Dim p1, p2 As Integer
        Dim s, s1, s2 As String
        sCaracter = ","
        p1 = 1
        For i = 0 To posicion - 1
            p2 = InStr(p1, cadena, sCaracter)
            p1 = InStr(p1, cadena, sCaracter) + 1
        Next

        s = Left(cadena, p2)

        p1 = 1
        ' The second scan runs one comma further, to the comma that closes the item being removed.
        For i = 0 To posicion
            p2 = InStr(p1, cadena, sCaracter)
            p1 = InStr(p1, cadena, sCaracter) + 1
        Next

        s1 = Right(cadena, Len(cadena) - p2)
        s2 = Right(cadena, Len(cadena) - p2)

        EliminarCa = s & nuevaCadena & s1
        DeOptimizeCode()
    End Function

    ''' <summary>
    ''' Writes the form's label, counter, code and current color into the selected schedule.
    ''' </summary>
    Public Sub EditarCedula()
        OptimizeCode()
        arregloCe(0, formIER.txtCedula2.Text - 1) = formIER.txtCedulaEtiqueta.Text
        ' The field shows the next counter to use, while the table keeps the last one used; hence
        ' the minus one, which CargaCe adds back.
        arregloCe(1, formIER.txtCedula2.Text - 1) = formIER.txtCedulaConsecutivo.Text - 1
        arregloCe(2, formIER.txtCedula2.Text - 1) = formIER.txtCedulaCodigo.Text

        Dim i As Integer = CInt(formIER.txtCedula2.Text - 1)
        arregloCe(7, i) = ierColorR
        arregloCe(8, i) = ierColorG
        arregloCe(9, i) = ierColorB
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Replaces the selected cable's code, number and coca in the three lists, after the same comma
    ''' check as CrearCable.
    ''' </summary>
    Public Sub EditarCable()
        OptimizeCode()
        Dim codigoC As Integer = InStr(formIER.txtCableCodigo.Text, ",")
        Dim NCable As Integer = InStr(formIER.txtCableNum.Text, ",")
        Dim CocaC As Integer = InStr(formIER.txtCablesCoca.Text, ",")
        If codigoC <> 0 Then
            MsgBox("El codigo no debe de contener comas (,)")
        ElseIf NCable <> 0 Then
            MsgBox("El numero de cables no debe de contener comas (,)")
        ElseIf CocaC <> 0 Then
            MsgBox("La coca no debe de contener (,)")
        Else
            arregloCe(3, formIER.txtCedula2.Text - 1) = EditarCa(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCableCodigo.Text, formIER.txtCable2.Text)
            arregloCe(4, formIER.txtCedula2.Text - 1) = EditarCa(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCableNum.Text, formIER.txtCable2.Text)
            arregloCe(5, formIER.txtCedula2.Text - 1) = EditarCa(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCablesCoca.Text, formIER.txtCable2.Text)
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Returns the list with item posicion (counted from 1) replaced by nuevaCadena, keeping the
    ''' commas around it.
    ''' </summary>
    Public Function EditarCa(cadena As String, nuevaCadena As String, posicion As Integer) As String
        OptimizeCode()
        Dim sCaracter As String
        Dim p1, p2 As Integer
        Dim s, s1, s2 As String
        sCaracter = ","
        p1 = 1
        For i = 0 To posicion - 1
            p2 = InStr(p1, cadena, sCaracter)
            p1 = InStr(p1, cadena, sCaracter) + 1
        Next

        ' Prefix up to and including the comma before the item.
        s = Left(cadena, p2)

        p1 = 1
        ' One more pass reaches the comma after the item; s1 is everything that follows it.
        For i = 0 To posicion
            p2 = InStr(p1, cadena, sCaracter)
            p1 = InStr(p1, cadena, sCaracter) + 1
        Next

        s1 = Right(cadena, Len(cadena) - p2)
        s2 = Right(cadena, Len(cadena) - p2)
        ' Example: ",A,B,C," with posicion 2 and "X" give s = ",A," and s1 = "C,", so the result
        ' is ",A,X,C,".
        EditarCa = s & nuevaCadena & "," & s1
        DeOptimizeCode()
    End Function

    ''' <summary>
    ''' Measures lengths in AutoCAD for the selected schedule and records them through
    ''' BuscandoDatos. In "Unico" mode the user draws a polyline point by point, and its length is
    ''' labelled at the mean of its vertices. In any other mode the user picks existing objects,
    ''' whose circumference or length is recorded and labelled at the pick point, one counter each.
    ''' The last counter used is stored in the schedule at the end.
    ''' </summary>
    Public Sub SiguientePuntoIER(perfil As String, conteo As Integer, datos() As Double)
        Dim lmtPts As Integer
        Dim arr2 As Object
        Dim xCoord As Double
        Dim yCoord As Double
        OptimizeCode()

        Dim NewLayer As Object
        Dim acadLayo As Object
        Dim PoLineas(1) As Double

        OptimizeCode()

        Dim wbLibro As Object
        Dim ws As Object
        wbLibro = excelApp.ActiveWorkbook
        ws = wbLibro.ActiveSheet

        DeOptimizeCode()

        Dim ent2(0) As Object
        Dim arr(2, 0) As Double

        conectarAutoCAD()
        If acadApp Is Nothing Or acadDoc Is Nothing Then
            ' Nothing placed: back one, as after the objects, since the caller advances it.
            formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text - 1
            Exit Sub
        End If
        EstablecerColorAcad(ierColorR, ierColorG, ierColorB)

        acadLayo = acadDoc.ActiveLayout

        Dim itFind As Integer
        Dim ctN As Double
        Dim ctActive As String = ws.Name

        AppActivate(acadApp.Caption)

        Dim ctName As String = acadDoc.Name
        Dim acActi As String = acadLayo.Name
        Dim ctPath As String = acadDoc.Path
        Dim pathCompleto As String = "G-CYBETRA\" & ctPath & "\" & ctName

        ' Definir nueva capa
        NewLayer = acadDoc.Layers.Add("GD-" & Right(perfil, Len(perfil) + InStr(perfil, "-")))
        NewLayer.Lineweight = 30
        NewLayer.TrueColor = colorAcad

        Call CallByName(acadDoc, "ActiveLayer", VbLet, NewLayer)

        Dim segmento As Object
        Dim tlMText As Object
        Dim err As Integer
        Dim c As Integer = 0
        Dim point(3) As Double
        Dim cord(1) As Double
        Dim ptEtiqueta(2) As Double
        'Por primera vez pide dos veces el punto,
        'pide primer vertice y segundo vertice
        If formIER.CmbCuantificar.Text = "Unico" Then
            Dim m As Object
            m = acadDoc.Application.Preferences.User
            ' err counts the vertices taken and is the index for the next AddVertex; it also
            ' divides the coordinate sums below.
            err = 1
            Dim pnt As Object
            ' Cancelling the first or second point jumps to saliendo, so nothing is drawn and the
            ' schedule's counter is not updated.
            On Error GoTo saliendo
            pnt = acadDoc.Utility.GetPoint(, _
                        "Primer vertice: ")
            xCoord = xCoord + pnt(0)
            yCoord = yCoord + pnt(1)
            point(0) = pnt(0)
            point(1) = pnt(1)

            On Error GoTo saliendo
            pnt = acadDoc.Utility.GetPoint(, _
                        "Segundo vertice: ")
            err = err + 1
            xCoord = xCoord + pnt(0)
            yCoord = yCoord + pnt(1)
            point(2) = pnt(0)
            point(3) = pnt(1)
            'El conteo se usa para hacer el promedio de posición
            'para meter la etiqueta
            c = c + 2
            'Primer linea en el documento
            segmento = acadDoc.ModelSpace.AddLightWeightPolyline(point)
            'Si son más segmentos
            Do
                On Error GoTo finSegmentos
                Dim e As Object
                e = acadDoc.Utility.GetPoint(, _
                "Siguiente vertice: ")
                cord(0) = e(0)
                cord(1) = e(1)
                xCoord = xCoord + e(0)
                yCoord = yCoord + e(1)
                ' The vertex goes at index err, the end of the polyline. Ending the picks with an
                ' error leaves the loop for finSegmentos.
                Call segmento.AddVertex(err, cord)
                err = err + 1
            Loop
finSegmentos:
            ' The label point is the mean of the vertices: (0,0), (10,0) and (10,10) give (6.67,
            ' 3.33).
            xCoord = xCoord / err
            ptEtiqueta(0) = xCoord
            yCoord = yCoord / err
            ptEtiqueta(1) = yCoord
            ptEtiqueta(2) = 0
            ' The label shows the polyline length rounded to two places, and that length is what
            ' BuscandoDatos records.
            tlMText = acadDoc.ModelSpace.AddMText(ptEtiqueta, 30, perfil & "-" & conteo & " (" & Math.Round(segmento.Length, 2) & ")")

            tlMText.ScaleEntity(ptEtiqueta, formIER.txtTamañoEtiqueta.Text)

            acadApp.Visible = True
            acadApp.WindowState = 3

            BuscandoDatos(acadDoc.Name, segmento.Length, perfil & "-" & conteo, datos)

        Else
            'Con esto se selecciona una figura
            Do
                'En caso de que se salga sin seleccionar un objeto
                On Error GoTo enMassage
                ' Any error here, including a cancelled or empty pick, ends the selection and
                ' jumps to enMassage.
                acadApp.ActiveDocument.Utility.GetEntity(ent2(lmtPts), arr2, "Seleccione un objeto:")
                ' Only these object types are kept; picking any other type is ignored and the
                ' prompt repeats.
                If "AcDbPolyline" = ent2(lmtPts).ObjectName Or "AcDbCircle" = ent2(lmtPts).ObjectName Or "AcDbHatch" = ent2(lmtPts).ObjectName Or "AcDbBlockReference" = ent2(lmtPts).ObjectName Or "AcDbMText" = ent2(lmtPts).ObjectName Then
                    arr(0, lmtPts) = arr2(0)
                    arr(1, lmtPts) = arr2(1)
                    arr(2, lmtPts) = arr2(2)
                    ' Kept objects stay hidden until the picking ends. ent2 and arr then grow by
                    ' one so the next pick has a slot.
                    ent2(lmtPts).Visible = False
                    lmtPts = lmtPts + 1
                    ReDim Preserve ent2(lmtPts)
                    ReDim Preserve arr(2, lmtPts)
                End If
            Loop
enMassage:
            For itFind = 0 To lmtPts - 1
                ent2(itFind).Visible = True
                ' Copy leaves a duplicate in the same place, so the duplicate keeps the original
                ' layer while the picked object moves to the schedule's layer.
                ent2(itFind).Copy
                ent2(itFind).Layer = "GD-" & Right(perfil, Len(perfil) + InStr(perfil, "-"))
                Select Case ent2(itFind).ObjectName
                    Case "AcDbCircle"
                        ' Circles are recorded by their circumference. The label added below
                        ' carries only the label and counter, with no length.
                        ctN = ent2(itFind).Circumference
                        BuscandoDatos(acadDoc.Name, ctN, perfil & "-" & conteo, datos)
                    Case "AcDbHatch"
                        MsgBox("No se puede obtener el perimetro de este elemento.")
                        ' The hatch is neither labelled nor counted; the objects picked after it
                        ' still are.
                        Continue For
                    Case Else
                        ' The other kept types are read through their Length property.
                        ctN = ent2(itFind).Length
                        BuscandoDatos(acadDoc.Name, ctN, perfil & "-" & conteo, datos)
                End Select

                ptEtiqueta(0) = arr(0, itFind)
                ptEtiqueta(1) = arr(1, itFind)
                ptEtiqueta(2) = arr(2, itFind)

                tlMText = acadDoc.ModelSpace.AddMText(ptEtiqueta, 30, perfil & "-" & conteo)

                tlMText.ScaleEntity(ptEtiqueta, formIER.txtTamañoEtiqueta.Text)

                acadApp.Visible = True
                acadApp.WindowState = 3

                ' The counter advances only for objects that were recorded, and conteo follows the
                ' field so the next label uses the new number.
                formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text + 1
                conteo = formIER.txtCedulaConsecutivo.Text
            Next
            ' Back to the last one used, as in the branch above: the caller advances it once more.
            formIER.txtCedulaConsecutivo.Text = formIER.txtCedulaConsecutivo.Text - 1
        End If
        ' Both modes reach this store; a cancelled first or second vertex in "Unico" mode skips
        ' it.
        arregloCe(1, CInt(formIER.txtCedula2.Text - 1)) = formIER.txtCedulaConsecutivo.Text
saliendo:
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Rebuilds the table from GenPre, as written by GuardarDatosIER, and shows the first schedule
    ''' and its first cable in the form. Books without a GenPre sheet are refused.
    ''' </summary>
    Public Sub CargarCables()
        OptimizeCode()
        Dim iX As Integer
        Dim wbLibro As Object
        Dim ws As Object
        wbLibro = excelApp.ActiveWorkbook
        ws = wbLibro.ActiveSheet

        If SheetExists(wbLibro, "GenPre") = False Then
            MsgBox("El formato del libro no es un formato autorizado, no es posible ejecutar el cuantificador en este libro.", MsgBoxStyle.Critical, "Formato Incompatible")
            Exit Sub
        End If

        'crear la cedula de sistema
        If wbLibro.Sheets("GenPre").Cells(1, 1).Value > -1 And wbLibro.Sheets("GenPre").Cells(1, 1).Text <> Nothing Then
            ' The check above lets only a filled A1 through. An empty A1 reads as 0 > -1, but its
            ' Text equals Nothing (the empty string), so a book that was never saved loads
            ' nothing. A1 holds the last index, so a value of 2 loads columns 0 to 2.
            For iX = 0 To CInt(wbLibro.Sheets("GenPre").Cells(1, 1).Value)
                'Leer casilla
                If iX = 0 Then
                    ReDim arregloCe(9, 0)
                Else
                    ReDim Preserve arregloCe(9, iX)
                End If
                arregloCe(0, iX) = wbLibro.Sheets("GenPre").Cells(2, iX + 1).Value
                arregloCe(1, iX) = wbLibro.Sheets("GenPre").Cells(3, iX + 1).Value
                arregloCe(2, iX) = wbLibro.Sheets("GenPre").Cells(4, iX + 1).Value
                arregloCe(3, iX) = wbLibro.Sheets("GenPre").Cells(5, iX + 1).Value
                arregloCe(4, iX) = wbLibro.Sheets("GenPre").Cells(6, iX + 1).Value
                arregloCe(5, iX) = wbLibro.Sheets("GenPre").Cells(7, iX + 1).Value
                arregloCe(6, iX) = wbLibro.Sheets("GenPre").Cells(8, iX + 1).Value
                arregloCe(7, iX) = wbLibro.Sheets("GenPre").Cells(9, iX + 1).Value
                arregloCe(8, iX) = wbLibro.Sheets("GenPre").Cells(10, iX + 1).Value
                arregloCe(9, iX) = wbLibro.Sheets("GenPre").Cells(11, iX + 1).Value

                ' The form is refreshed on every pass, but always from the first column, so after
                ' the loop it shows schedule 1 of the count.
                formIER.txtCedula1.Text = wbLibro.Sheets("GenPre").Cells(1, 1).Value + 1
                formIER.txtCedula2.Text = 1
                formIER.txtCedulaEtiqueta.Text = arregloCe(0, formIER.txtCedula2.Text - 1)
                formIER.txtCedulaConsecutivo.Text = arregloCe(1, formIER.txtCedula2.Text - 1) + 1
                formIER.txtCedulaCodigo.Text = arregloCe(2, formIER.txtCedula2.Text - 1)

                ' Stored colors come back from the table as strings and are converted with CInt.
                Dim col As Color = Color.FromArgb(CInt(arregloCe(7, formIER.txtCedula2.Text - 1)), CInt(arregloCe(8, formIER.txtCedula2.Text - 1)), CInt(arregloCe(9, formIER.txtCedula2.Text - 1)))
                EstablecerColorIER(col)
                formIER.btnCedulaColor.BackColor = Color.FromArgb(ierColorR, ierColorG, ierColorB)

                ' A cable count of "0" blanks the cable fields; otherwise cable 1 is shown.
                If arregloCe(6, formIER.txtCedula2.Text - 1) = "0" Then
                    formIER.txtCableCodigo.Text = ""
                    formIER.txtCableNum.Text = ""
                    formIER.txtCablesCoca.Text = ""
                    formIER.txtCable1.Text = 0
                    formIER.txtCable2.Text = 0
                Else
                    formIER.txtCable2.Text = 1
                    formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
                    formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
                    formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
                    formIER.txtCable1.Text = arregloCe(6, formIER.txtCedula2.Text - 1)
                End If
            Next
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Moves the schedule selection forward and shows it, like SubeCe but leaving
    ''' textChangedFromUser as it is.
    ''' </summary>
    Public Sub RellenarCe(indiceCedula As Integer)
        OptimizeCode()
        ' Wraps around: with 3 schedules, selection 3 goes back to 1. Val treats empty or
        ' non-numeric text as 0.
        If Val(formIER.txtCedula2.Text) < Val(formIER.txtCedula1.Text) Then
            formIER.txtCedula2.Text = formIER.txtCedula2.Text + 1
        Else
            formIER.txtCedula2.Text = 1
        End If
        formIER.txtCedulaEtiqueta.Text = arregloCe(0, formIER.txtCedula2.Text - 1)
        ' Shows the next counter to use, which is the stored last-used value plus one.
        formIER.txtCedulaConsecutivo.Text = arregloCe(1, formIER.txtCedula2.Text - 1) + 1
        formIER.txtCedulaCodigo.Text = arregloCe(2, formIER.txtCedula2.Text - 1)

        Dim col As Color = Color.FromArgb(CInt(arregloCe(7, formIER.txtCedula2.Text - 1)), CInt(arregloCe(8, formIER.txtCedula2.Text - 1)), CInt(arregloCe(9, formIER.txtCedula2.Text - 1)))
        EstablecerColorIER(col)
        formIER.btnCedulaColor.BackColor = Color.FromArgb(ierColorR, ierColorG, ierColorB)

        If arregloCe(6, formIER.txtCedula2.Text - 1) = "0" Then
            formIER.txtCableCodigo.Text = ""
            formIER.txtCableNum.Text = ""
            formIER.txtCablesCoca.Text = ""
            formIER.txtCable1.Text = 0
            formIER.txtCable2.Text = 0
        Else
            formIER.txtCable2.Text = 1
            formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCable1.Text = arregloCe(6, formIER.txtCedula2.Text - 1)
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Selects the next schedule, wrapping from the last to the first, and fills the form from the
    ''' table.
    ''' </summary>
    Public Sub SubeCe()
        OptimizeCode()
        textChangedFromUser = False
        If Val(formIER.txtCedula2.Text) < Val(formIER.txtCedula1.Text) Then
            formIER.txtCedula2.Text = formIER.txtCedula2.Text + 1
        Else
            formIER.txtCedula2.Text = 1
        End If
        formIER.txtCedulaEtiqueta.Text = arregloCe(0, formIER.txtCedula2.Text - 1)
        formIER.txtCedulaConsecutivo.Text = arregloCe(1, formIER.txtCedula2.Text - 1) + 1
        formIER.txtCedulaCodigo.Text = arregloCe(2, formIER.txtCedula2.Text - 1)

        Dim col As Color = Color.FromArgb(CInt(arregloCe(7, formIER.txtCedula2.Text - 1)), CInt(arregloCe(8, formIER.txtCedula2.Text - 1)), CInt(arregloCe(9, formIER.txtCedula2.Text - 1)))
        EstablecerColorIER(col)
        formIER.btnCedulaColor.BackColor = Color.FromArgb(ierColorR, ierColorG, ierColorB)

        If arregloCe(6, formIER.txtCedula2.Text - 1) = "0" Then
            formIER.txtCableCodigo.Text = ""
            formIER.txtCableNum.Text = ""
            formIER.txtCablesCoca.Text = ""
            formIER.txtCable1.Text = 0
            formIER.txtCable2.Text = 0
        Else
            formIER.txtCable2.Text = 1
            formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCable1.Text = arregloCe(6, formIER.txtCedula2.Text - 1)
        End If
        DeOptimizeCode()
        textChangedFromUser = True
    End Sub

    ''' <summary>
    ''' Selects the previous schedule, wrapping from the first to the last, so selection 1 of 3 goes
    ''' to 3.
    ''' </summary>
    Public Sub BajaCe()
        OptimizeCode()
        textChangedFromUser = False
        If Val(formIER.txtCedula2.Text) - 1 < 1 Then
            formIER.txtCedula2.Text = formIER.txtCedula1.Text
        Else
            formIER.txtCedula2.Text = formIER.txtCedula2.Text - 1
        End If
        formIER.txtCedulaEtiqueta.Text = arregloCe(0, formIER.txtCedula2.Text - 1)
        formIER.txtCedulaConsecutivo.Text = arregloCe(1, formIER.txtCedula2.Text - 1) + 1
        formIER.txtCedulaCodigo.Text = arregloCe(2, formIER.txtCedula2.Text - 1)

        Dim col As Color = Color.FromArgb(CInt(arregloCe(7, formIER.txtCedula2.Text - 1)), CInt(arregloCe(8, formIER.txtCedula2.Text - 1)), CInt(arregloCe(9, formIER.txtCedula2.Text - 1)))
        EstablecerColorIER(col)
        formIER.btnCedulaColor.BackColor = Color.FromArgb(ierColorR, ierColorG, ierColorB)

        If arregloCe(6, formIER.txtCedula2.Text - 1) = "0" Then
            formIER.txtCableCodigo.Text = ""
            formIER.txtCableNum.Text = ""
            formIER.txtCablesCoca.Text = ""
            formIER.txtCable1.Text = 0
            formIER.txtCable2.Text = 0
        Else
            formIER.txtCable2.Text = 1
            formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCable1.Text = arregloCe(6, formIER.txtCedula2.Text - 1)
        End If
        DeOptimizeCode()
        textChangedFromUser = True
    End Sub

    ''' <summary>
    ''' Fills the form from the schedule already in txtCedula2 without moving the selection;
    ''' EliminarCedula calls it after removing a column.
    ''' </summary>
    Public Sub CargaCe()
        OptimizeCode()
        textChangedFromUser = False

        formIER.txtCedulaEtiqueta.Text = arregloCe(0, formIER.txtCedula2.Text - 1)
        formIER.txtCedulaConsecutivo.Text = arregloCe(1, formIER.txtCedula2.Text - 1) + 1
        formIER.txtCedulaCodigo.Text = arregloCe(2, formIER.txtCedula2.Text - 1)

        Dim col As Color = Color.FromArgb(CInt(arregloCe(7, formIER.txtCedula2.Text - 1)), CInt(arregloCe(8, formIER.txtCedula2.Text - 1)), CInt(arregloCe(9, formIER.txtCedula2.Text - 1)))
        EstablecerColorIER(col)
        formIER.btnCedulaColor.BackColor = Color.FromArgb(ierColorR, ierColorG, ierColorB)

        If arregloCe(6, formIER.txtCedula2.Text - 1) = "0" Then
            formIER.txtCableCodigo.Text = ""
            formIER.txtCableNum.Text = ""
            formIER.txtCablesCoca.Text = ""
            formIER.txtCable1.Text = 0
            formIER.txtCable2.Text = 0
        Else
            formIER.txtCable2.Text = 1
            formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
            formIER.txtCable1.Text = arregloCe(6, formIER.txtCedula2.Text - 1)
        End If
        DeOptimizeCode()
        textChangedFromUser = True
    End Sub

    ''' <summary>
    ''' Selects the next cable of the selected schedule, wrapping from the last to the first, and
    ''' shows its three values.
    ''' </summary>
    Public Sub SubeCa()
        OptimizeCode()
        If Val(formIER.txtCable2.Text) < Val(formIER.txtCable1.Text) Then
            formIER.txtCable2.Text = formIER.txtCable2.Text + 1
        Else
            formIER.txtCable2.Text = 1
        End If
        formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Selects the previous cable, wrapping from the first to the last, and shows its three values.
    ''' </summary>
    Public Sub BajaCa()
        OptimizeCode()
        If Val(formIER.txtCable2.Text) - 1 < 1 Then
            formIER.txtCable2.Text = formIER.txtCable1.Text
        Else
            formIER.txtCable2.Text = formIER.txtCable2.Text - 1
        End If
        formIER.txtCableCodigo.Text = ExtraerTexto(arregloCe(3, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        formIER.txtCableNum.Text = ExtraerTexto(arregloCe(4, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        formIER.txtCablesCoca.Text = ExtraerTexto(arregloCe(5, formIER.txtCedula2.Text - 1), formIER.txtCable2.Text)
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Adds the displayed text of each non-empty cell of a named range to the combo box. Existing
    ''' items are kept, so calling twice lists them twice, and a name that is not found leaves the
    ''' box unchanged.
    ''' </summary>
    Public Sub PopulateComboBoxFromRange(ByVal strRangeName As String, ByVal cmb As System.Windows.Forms.ComboBox)
        OptimizeCode()
        Dim wb As Microsoft.Office.Interop.Excel.Workbook
        wb = excelApp.ActiveWorkbook
        Dim nmRange As Microsoft.Office.Interop.Excel.Range
        nmRange = GetNamedRange(wb, strRangeName)
        If nmRange Is Nothing Then Exit Sub
        Dim c As Microsoft.Office.Interop.Excel.Range

        For Each c In nmRange.Cells
            If IsNothing(c.Value()) = False Then
                cmb.Items.Add(c.Text)
            End If
        Next c
    End Sub

    ''' <summary>
    ''' Looks for the name first among the workbook's names and then among those of the sheet
    ''' "listas". The first exact match returns its range, and no match returns Nothing. The second
    ''' pass needs a sheet named "listas" to exist.
    ''' </summary>
    Public Function GetNamedRange(ByVal wb As Microsoft.Office.Interop.Excel.Workbook, ByVal strSearch As String) As Microsoft.Office.Interop.Excel.Range
        Dim nmName As Microsoft.Office.Interop.Excel.Name

        For Each nmName In wb.Names
            If nmName.Name = strSearch Then
                Return nmName.RefersToRange
            End If
        Next nmName

        For Each nmName In wb.Sheets("listas").Names
            If nmName.Name = strSearch Then
                Return nmName.RefersToRange
            End If
        Next nmName
        Return Nothing

    End Function

#End Region

#End Region

End Module
