' Links an Excel add-in to a running AutoCAD session so that drawing geometry can be measured into
' worksheet rows. Each quantifying routine first puts Excel into batch mode and attaches to
' AutoCAD through the shared acadApp and acadDoc fields. It then makes a colored layer derived
' from the label active and gets geometry in one of three ways: picking points, picking entities
' one at a time, or an on-screen selection set. The value is a length, an area or a piece count,
' scaled by the form's DWG scale, and it is drawn as an MText label and appended as a row by
' escribirDatosLibre, after which the consecutive number on the form is advanced and Excel is
' restored. CargarSecuencial derives the next free number from existing rows, and CrearRes builds
' an index sheet with links to and from each data sheet.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel

Public Module ProcessModule
    ''' <summary>
    ''' Late-bound state shared by all routines: OptimizeCode fills excelApp, conectarAutoCAD fills
    ''' acadApp and acadDoc, EstablecerColorAcad fills colorAcad, and the quantifying routines set
    ''' layoutActivo. Later steps read these fields instead of receiving them as arguments.
    ''' </summary>
    Public excelApp = Nothing
    Public acadApp = Nothing
    Public acadDoc = Nothing
    Public layoutActivo = Nothing
    Public colorAcad = Nothing
    ''' <summary>
    ''' The initializer reads the ribbon's form only once, when the module is first used. If that
    ''' reference was still Nothing at that moment or is replaced later,
    ''' InitializeFormLibreReference must run before any routine that touches formActual.
    ''' </summary>
    Public formActual As FormLibre = CuantificadorGDRibbon.myFormLibre


    Public Sub InitializeFormLibreReference()
        formActual = CuantificadorGDRibbon.myFormLibre
    End Sub
    ''' <summary>
    ''' Asks for the Excel application object up to maxRetries times and sleeps delayMilliseconds
    ''' after each failure, so with the defaults it sleeps at most 5 × 500 ms = 2.5 s. The result is
    ''' only returned and the module's excelApp field is left untouched. Nothing comes back when
    ''' every attempt fails, or when maxRetries is below 1 because the loop then never runs.
    ''' </summary>
    Public Function GetExcelInstance(Optional maxRetries As Integer = 5, Optional delayMilliseconds As Integer = 500) As Microsoft.Office.Interop.Excel.Application
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing

        For attempt As Integer = 1 To maxRetries
            Try
                excelApp = GetObject(Nothing, "Excel.Application")
                Exit For
            Catch ex As Exception
                System.Threading.Thread.Sleep(delayMilliseconds)
            End Try
        Next

        Return excelApp
    End Function

    ''' <summary>
    ''' Puts Excel into batch mode before many cell reads or writes. The first call caches the
    ''' add-in's Application in excelApp and later calls reuse it. Calls don't nest: a single
    ''' DeOptimizeCode restores everything at once. For example, escribirDatosLibre runs inside a
    ''' quantifying routine, and its own DeOptimizeCode turns updating, events and automatic
    ''' calculation back on before the outer routine ends.
    ''' </summary>
    Public Sub OptimizeCode()
        Try
            If excelApp Is Nothing Then
                excelApp = Globals.ThisAddIn.Application
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Error al ejecutar aplicación de Excel")
            MsgBox("Excel is not running. Please open Excel and try again.", vbCritical, "Error")
            Exit Sub
        End Try
        Try
            With excelApp
                .ScreenUpdating = False
                .EnableEvents = False
                .Calculation = XlCalculation.xlCalculationManual
            End With
        Catch ex As Exception
            Logger.LogError(ex, "Error al ejecutar aplicación de Excel")
        End Try
    End Sub

    ''' <summary>
    ''' Undoes OptimizeCode. Each routine in this module that calls OptimizeCode also calls this on
    ''' its normal exits, including the early returns taken when AutoCAD is unavailable.
    ''' </summary>
    Public Sub DeOptimizeCode()
        Try
            If excelApp Is Nothing Then
                excelApp = Globals.ThisAddIn.Application
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Error al ejecutar aplicación de Excel")
            MsgBox("Excel is not running. Please open Excel and try again.", vbCritical, "Error")
            Exit Sub
        End Try
        Try
            With excelApp
                .ScreenUpdating = True
                .EnableEvents = True
                .Calculation = XlCalculation.xlCalculationAutomatic
            End With
        Catch ex As Exception
            Logger.LogError(ex, "Error al ejecuitar xlCalculationAutomatic")
        End Try
    End Sub

    ''' <summary>
    ''' Attaches to the AutoCAD instance that is already running and to its active document. A
    ''' failure shows a message instead of raising an exception, and the fields that could not be
    ''' filled are set to Nothing. Callers must therefore test acadApp and acadDoc afterwards, as
    ''' each quantifying routine does.
    ''' </summary>
    Public Sub conectarAutoCAD()
        Try
            acadApp = Marshal.GetActiveObject("AutoCAD.Application")
        Catch ex As Exception
            acadApp = Nothing
            acadDoc = Nothing
            Logger.LogError(ex, "Error al ejecutar aplicación de AUTOCAD")
            MsgBox("Ha ocurrido un error al inicializar la aplicación de AutoCAD, verifique que la aplicación esté abierta, consulte los logs para mayor información", vbCritical + vbOKOnly, "Grupo CYBETRA")
            Exit Sub
        End Try
        Try
            ' When no drawing is open this line fails: acadApp stays set but acadDoc is cleared,
            ' which still makes the callers' Nothing test stop them.
            acadDoc = acadApp.ActiveDocument
            acadApp.Visible = True
            acadApp.WindowState = 3
            Logger.LogInfo("Aplicación y documento de AutoCAD referenciado exitosamente")
        Catch ex As Exception
            acadDoc = Nothing
            Logger.LogError(ex, "Error al establecer documento AutoCAD")
            MsgBox("No hay un documento activo en AutoCAD. Abra un documento antes de continuar. Consulte los logs para mayor información", vbCritical + vbOKOnly, "Grupo CYBETRA")
        End Try
    End Sub
    ''' <summary>
    ''' Creates a true-color object whose ProgID ends in the first two characters of acadApp.Version
    ''' and sets its RGB. Under On Error Resume Next any failure is passed over silently, and
    ''' colorAcad keeps whatever value it had before; the later layer TrueColor assignment uses that
    ''' value.
    ''' </summary>
    Public Sub EstablecerColorAcad(r As Integer, g As Integer, b As Integer)
        On Error Resume Next
        colorAcad = acadApp.GetInterfaceObject("AutoCAD.AcCmColor." & Left(acadApp.Version, 2))
        colorAcad.SetRGB(r, g, b)
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Lets the user draw a polyline point by point and records its measure. The first two picks
    ''' create a two-vertex lightweight polyline, and each further pick appends one vertex. Ending
    ''' the point prompt jumps to ErrorPolilinea, which measures the polyline, labels it at the
    ''' average of the picked points and writes a row. A failed first or second pick, or an invalid
    ''' scale, goes straight to ErrorCuantificar, which only restores Excel and reshows the form.
    ''' </summary>
    Public Sub CuantificaLibreUno(etiqueta As String, conteo As Integer, datosA() As Double, selectedColor As System.Drawing.Color)
        Dim myObjectResum = Nothing
        Dim Start_X As Double, Start_Y As Double
        Dim varPnto() As Double, varPoint() As Double, vertexCollection() As Double
        Dim vertexPoint() As Double, varRes = Nothing, pasos As Integer
        Dim numVertices As Integer

        OptimizeCode()

        ReDim varPoint(1)
        conectarAutoCAD() 'referencia variables acadApp y acadDoc
        If acadApp Is Nothing Or acadDoc Is Nothing Then
            DeOptimizeCode()
            Exit Sub
        End If

        EstablecerColorAcad(selectedColor.R, selectedColor.G, selectedColor.B)

        layoutActivo = acadDoc.ActiveLayout

        Dim workbookActivo As String
        Dim hojaActivo As String
        Dim layoutName As String
        Dim acadFilePath As String
        Dim LayerNameNew As String

        workbookActivo = excelApp.ActiveWorkbook.ActiveSheet.Name
        AppActivate(acadApp.Caption)
        hojaActivo = acadDoc.Name
        layoutName = layoutActivo.Name
        acadFilePath = acadDoc.Path

        colorAcad.SetRGB(selectedColor.R, selectedColor.G, selectedColor.B)
        LayerNameNew = "G-CYBETRA\" & acadFilePath & "\" & hojaActivo

        ' The layer is named "TELRANOR-" plus the text after the first "-" of the label. When the
        ' label has no "-", InStr returns 0 and the whole label is used.
        myObjectResum = acadDoc.Layers.Add("TELRANOR-" & Right(etiqueta, Len(etiqueta) - InStr(etiqueta, "-")))
        myObjectResum.Lineweight = 30
        myObjectResum.TrueColor = colorAcad
        ' ActiveLayer is assigned through CallByName because the document is late-bound. With this
        ' layer active, the polyline and the MText created below are placed on it.
        CallByName(acadDoc, "ActiveLayer", vbLet, myObjectResum)

        'Obtencion de datos
        ReDim vertexCollection(3)
        ReDim varPnto(1)
        ReDim varPoint(1)
        ReDim vertexPoint(2)
        Dim resultUserPnt = Nothing
        Dim myUtility As Object


        myUtility = acadDoc.Application.Preferences.User
        pasos = 1

        On Error GoTo ErrorCuantificar
        ' Any failure at the first two prompts, such as Esc, jumps to ErrorCuantificar, so nothing
        ' is measured or written.
        resultUserPnt = acadDoc.Utility.GetPoint(, "Primer vertice: ")
        ' Start_X and Start_Y sum the coordinates of every accepted point, and pasos counts those
        ' points; dividing one by the other later gives the mean position.
        Start_X += resultUserPnt(0)
        Start_Y += resultUserPnt(1)
        vertexCollection(0) = resultUserPnt(0)
        vertexCollection(1) = resultUserPnt(1)
        varPnto(0) = resultUserPnt(0)
        varPnto(1) = resultUserPnt(1)

        'Segundo vertice de la polilinea
        On Error GoTo ErrorCuantificar
        resultUserPnt = acadDoc.Utility.GetPoint(, "Segundo vertice: ")
        pasos += 1
        Start_X += resultUserPnt(0)
        Start_Y += resultUserPnt(1)
        vertexCollection(2) = resultUserPnt(0)
        vertexCollection(3) = resultUserPnt(1)
        numVertices += 2


        ' The two picks become the initial vertices, passed as a flat list of four doubles (X0,
        ' Y0, X1, Y1). varRes keeps the new polyline for AddVertex and for measuring.
        varRes = acadDoc.ModelSpace.AddLightWeightPolyline(vertexCollection)

        ' The loop has no exit condition of its own. It ends only when GetPoint raises an error,
        ' for example on Enter or Esc, which jumps to ErrorPolilinea with the polyline as drawn so
        ' far.
        While True
            On Error GoTo ErrorPolilinea
            resultUserPnt = acadDoc.Utility.GetPoint(, "Siguiente vertice: ")

            varPoint(0) = resultUserPnt(0)
            ' Guardar la coordenada X del punto en un Double
            varPoint(1) = resultUserPnt(1)
            ' Guardar la coordenada Y del punto en un Double
            Start_X += resultUserPnt(0)
            Start_Y += resultUserPnt(1)

            ' pasos equals the number of vertices already present, so each new vertex is appended:
            ' the first extra point goes in at index 2, after vertices 0 and 1.
            varRes.AddVertex(pasos, varPoint)
            pasos += 1
        End While
ErrorPolilinea:
        Dim decimales As Integer

        ' A precision text other than these three options leaves decimales at 0, so values are
        ' rounded to whole units.
        Select Case formActual.CmbPrecision.SelectedItem.ToString
            Case "0" : decimales = 0
            Case "0.00" : decimales = 2
            Case "0.000" : decimales = 3
        End Select

        Dim EscalaDWG As Double

        If Not Double.TryParse(formActual.TxtEscalaDWG.Text, EscalaDWG) Then
            MsgBox("El valor de 'Escala DWG' no es un número válido.", vbCritical, "Error")
            GoTo ErrorCuantificar ' Sin medir ni escribir: restaura Excel y vuelve a mostrar el formulario
        End If
        Dim areaEntEtiq As Double
        ' Values are rounded first and scaled afterwards. A length of 12.3456 with precision
        ' "0.00" and scale 100 gives 12.35 × 100 = 1235. An area is multiplied by the scale
        ' squared, so 2.5 with scale 10 gives 250. Piezas always yields 1, and any other option
        ' leaves the value at 0. Only Superficie closes the drawn outline.
        Select Case formActual.CmbCuantificar.SelectedItem.ToString
            Case "Longitud"
                varRes.Closed = False
                areaEntEtiq = Math.Round(varRes.Length, decimales) * EscalaDWG
            Case "Superficie"
                varRes.Closed = True
                areaEntEtiq = Math.Round(varRes.Area, decimales) * (EscalaDWG ^ 2)
            Case "Piezas"
                varRes.Closed = False
                areaEntEtiq = Convert.ToDouble(Math.Round(1, decimales))
        End Select


        ' Obtener el centro de la línea polilínea y insertar la etiqueta
        Start_X = Start_X / pasos
        vertexPoint(0) = Start_X
        Start_Y = Start_Y / pasos
        vertexPoint(1) = Start_Y
        vertexPoint(2) = 0 ' Considerando que es un plano en 2D, Z puede ser 0

        Dim objResum
        'Vamos a suponer que todas las etiquetas se crean con una altura de 30
        objResum = acadDoc.ModelSpace.AddMText(vertexPoint, 30, etiqueta & "-" & conteo & " (" & Math.Round(areaEntEtiq, 2) & ")")
        ' The text reads the label, "-", conteo and the value rounded to two places, e.g. "A-3
        ' (1235)". It is then scaled about its insertion point by the label size typed in the
        ' form.
        objResum.ScaleEntity(vertexPoint, formActual.TxtTamanoEtiqueta.Text)

        acadApp.Visible = True
        acadApp.WindowState = 3

        ' The row goes to whichever sheet is active in Excel at this moment and records the
        ' drawing's name. conteo names this row, while TxtConsecutivo is advanced from its own
        ' text regardless of conteo; for example, "5" becomes 6.
        escribirDatosLibre(excelApp.ActiveWorkbook.ActiveSheet.Name, areaEntEtiq, etiqueta & "-" & conteo, acadDoc.Name, datosA)
        formActual.TxtConsecutivo.Text = formActual.TxtConsecutivo.Text + 1

ErrorCuantificar:
        ' Execution reaches this label both by falling through after a normal run and by the jumps
        ' above, so every path that arrives here restores Excel and reloads the form's labels.
        DeOptimizeCode()

        formActual.CargarEtiquetas()
        formActual.Show()
        formActual.BringToFront()

    End Sub
    ''' <summary>
    ''' Measures existing entities that the user picks one at a time with GetEntity. Accepted picks
    ''' (lightweight polylines, circles, hatches, block references and MText) are hidden while
    ''' picking goes on, and their pick points are kept in varPnto. Picking ends through the error
    ''' handler. Each collected entity is then shown again, duplicated, moved to the label's layer,
    ''' measured, labelled at its pick point and written to the sheet that was active when the
    ''' command began.
    ''' </summary>
    Public Sub CuantificaLibreVar2(etiqueta As String, conteo As Integer, datosA() As Double, selectedColor As System.Drawing.Color)
        Dim ep, ItemsSelected()
        Dim LayerNameNew, acadFilePath As String, layoutName As String

        OptimizeCode()
        Dim myObjectResum As Object
        Dim varPoint() As Double

        ReDim varPoint(1)

        conectarAutoCAD() 'referencia variables acadApp y acadDoc
        If acadApp Is Nothing Or acadDoc Is Nothing Then
            DeOptimizeCode()
            Exit Sub
        End If

        EstablecerColorAcad(selectedColor.R, selectedColor.G, selectedColor.B)

        layoutActivo = acadDoc.ActiveLayout

        Dim vertexCollection(2) As Double
        Dim workbookActivo As String
        Dim hojaActivo As String

        workbookActivo = excelApp.ActiveWorkbook.ActiveSheet.Name
        AppActivate(acadApp.Caption)
        hojaActivo = acadDoc.Name
        layoutName = layoutActivo.Name
        acadFilePath = acadDoc.Path

        colorAcad.SetRGB(selectedColor.R, selectedColor.G, selectedColor.B)
        LayerNameNew = "G-CYBETRA\" & acadFilePath & "\" & hojaActivo

        myObjectResum = acadDoc.Layers.Add("TELRANOR-" & Right(etiqueta, Len(etiqueta) - InStr(etiqueta, "-")))
        myObjectResum.Lineweight = 30
        myObjectResum.TrueColor = colorAcad
        CallByName(acadDoc, "ActiveLayer", vbLet, myObjectResum)


        ItemsSelected = Nothing
        ' ep receives the pick point from each GetEntity call as X, Y and Z.
        ep = Array.CreateInstance(GetType(Double), 3)

        Dim myUtility As Object = acadApp.ActiveDocument.Utility
        Dim i As Integer
        ' One column per accepted entity, with rows 0 to 2 holding the X, Y and Z of its pick
        ' point. Only the last dimension grows, because that is the only one ReDim Preserve may
        ' change.
        Dim varPnto(2, 0) As Double
        i = 0
        ReDim ItemsSelected(i)
        On Error GoTo ErroTipoEntidad
        Do While True
            ' An error raised by GetEntity (Enter, Esc or a miss, the first pick included) or while
            ' reading the entity jumps to ErroTipoEntidad. This ends picking, and the entities
            ' collected so far are processed.
            acadApp.ActiveDocument.Utility.GetEntity(ItemsSelected(i), ep, "Seleccione un objeto:=")

            On Error GoTo ErroTipoEntidad
            ' Slot i always receives the entity being picked. A rejected type leaves i unchanged,
            ' so the next pick overwrites that slot, while each accepted entity grows both arrays
            ' by one to open the next free slot.
            If ItemsSelected(i).ObjectName = "AcDbPolyline" Or ItemsSelected(i).ObjectName = "AcDbCircle" Or ItemsSelected(i).ObjectName = "AcDbHatch" Or ItemsSelected(i).ObjectName = "AcDbBlockReference" Or ItemsSelected(i).ObjectName = "AcDbMText" Then

                varPnto(0, i) = ep(0)
                varPnto(1, i) = ep(1)
                varPnto(2, i) = ep(2)
                ItemsSelected(i).Visible = False
                i += 1
                ReDim Preserve ItemsSelected(i)
                ReDim Preserve varPnto(2, i)
            End If

        Loop
ErroTipoEntidad:
        Dim j As Integer
        ' i counts accepted entities only, so the empty slot left by the last ReDim Preserve is
        ' never read.
        For j = 0 To i - 1 'Polilineas

            ItemsSelected(j).Visible = True
            ' Copy leaves a duplicate on the entity's current layer, then the original is moved to
            ' the label's layer added above, where its label goes too.
            ItemsSelected(j).Copy()
            ItemsSelected(j).Layer = myObjectResum.Name

            ' These locals are declared inside the loop without initializers, so VB keeps their
            ' values from the previous iteration. If the measure option matches none of the three
            ' cases below, the previous entity's value is written again (0 for the first entity).
            Dim Longitud_Poli As Double, decimales As Integer, objResum As Object

            Select Case formActual.CmbPrecision.SelectedItem.ToString
                Case "0" : decimales = 0
                Case "0.00" : decimales = 2
                Case "0.000" : decimales = 3
            End Select

            ' For Longitud, circles use Circumference and every other accepted type uses Length,
            ' scaled by the DWG scale. Superficie scales Area by the scale squared, and Piezas
            ' counts 1. CDbl raises an exception when the scale text is not numeric, because this
            ' routine has no TryParse check.
            If formActual.CmbCuantificar.Text = "Longitud" Then
                Select Case ItemsSelected(j).ObjectName
                    Case "AcDbCircle"
                        Longitud_Poli = Math.Round(ItemsSelected(j).Circumference, decimales) * CDbl(formActual.TxtEscalaDWG.Text)

                    Case "AcDbHatch"
                        MsgBox("No se puede obtener el perímetro de este elemento.")
                        ' Only this entity is left without label and row; the later ones are
                        ' still made visible, labelled and written.
                        Continue For
                    Case Else
                        Longitud_Poli = Math.Round(ItemsSelected(j).Length, decimales) * CDbl(formActual.TxtEscalaDWG.Text)
                End Select

            End If
            If formActual.CmbCuantificar.Text = "Superficie" Then
                Longitud_Poli = Math.Round(ItemsSelected(j).Area, decimales) * (CDbl(formActual.TxtEscalaDWG.Text) ^ 2)
            End If
            If formActual.CmbCuantificar.Text = "Piezas" Then
                Longitud_Poli = Convert.ToDouble(Math.Round(1, decimales))
            End If
            vertexCollection(0) = varPnto(0, j)
            vertexCollection(1) = varPnto(1, j)
            vertexCollection(2) = varPnto(2, j)
            ' The label uses the current consecutive number rather than conteo, so each entity in
            ' one run gets its own number: starting at 5, three entities are labelled 5, 6 and 7.
            objResum = acadDoc.ModelSpace.AddMText(vertexCollection, 30, etiqueta & "-" & formActual.TxtConsecutivo.Text & " (" & Math.Round(Longitud_Poli, 2) & ")")
            objResum.ScaleEntity(vertexCollection, CDbl(formActual.TxtTamanoEtiqueta.Text))
            acadApp.Visible = True
            acadApp.WindowState = 3

            ' workbookActivo holds the name of the sheet that was active before focus moved to
            ' AutoCAD, so every row of the run goes to that sheet.
            escribirDatosLibre(workbookActivo, Longitud_Poli, etiqueta & "-" & formActual.TxtConsecutivo.Text, acadDoc.Name, datosA)
            formActual.TxtConsecutivo.Text = formActual.TxtConsecutivo.Text + 1

        Next

        DeOptimizeCode()
        formActual.CargarEtiquetas()
        formActual.Show()
        formActual.BringToFront()
    End Sub

    ''' <summary>
    ''' Measures, labels and writes entities the same way as CuantificaLibreVar2. The difference is
    ''' that the entities come from a single on-screen selection gathered in a named selection set,
    ''' and each label is placed at the reference point from ObtenerPuntoEntidad instead of at a
    ''' pick point.
    ''' </summary>
    Public Sub CuantificaLibreVar(etiqueta As String, conteo As Integer, datosA() As Double, selectedColor As System.Drawing.Color)
        Dim ss, ep, ItemsSelected()
        Dim LayerNameNew, acadFilePath As String, layoutName As String


        OptimizeCode()

        Dim myObjectResum As Object
        Dim varPoint() As Double
        Dim i As Integer

        ReDim varPoint(1)

        conectarAutoCAD() 'referencia variables acadApp y acadDoc
        If acadApp Is Nothing Or acadDoc Is Nothing Then
            DeOptimizeCode()
            Exit Sub
        End If

        EstablecerColorAcad(selectedColor.R, selectedColor.G, selectedColor.B)

        layoutActivo = acadDoc.ActiveLayout

        Dim vertexCollection(2) As Double
        Dim workbookActivo As String
        Dim hojaActivo As String

        workbookActivo = excelApp.ActiveWorkbook.ActiveSheet.Name
        AppActivate(acadApp.Caption)
        hojaActivo = acadDoc.Name
        layoutName = layoutActivo.Name
        acadFilePath = acadDoc.Path

        colorAcad.SetRGB(selectedColor.R, selectedColor.G, selectedColor.B)
        LayerNameNew = "G-CYBETRA\" & acadFilePath & "\" & hojaActivo

        myObjectResum = acadDoc.Layers.Add("TELRANOR-" & Right(etiqueta, Len(etiqueta) - InStr(etiqueta, "-")))
        myObjectResum.Lineweight = 30
        myObjectResum.TrueColor = colorAcad
        CallByName(acadDoc, "ActiveLayer", vbLet, myObjectResum)

        ItemsSelected = Nothing
        Dim varPnto(2, 0) As Double
        ep = Array.CreateInstance(GetType(Double), 3)

        Dim myUtility As Object = acadApp.ActiveDocument.Utility

        i = 0
        ReDim ItemsSelected(i)
        Dim ssName As String = "miSeleccion"
        Try
            ' Any set left over under this name is deleted first so that Add can create it anew;
            ' when no such set exists, the resulting error is ignored.
            acadDoc.SelectionSets.Item(ssName).Delete()
        Catch ex As Exception
            ' Ignorar error si el SelectionSet no existe
        End Try

        ss = acadDoc.SelectionSets.Add(ssName)
        ' SelectOnScreen waits until the user finishes selecting in AutoCAD. Entities of types
        ' other than the five accepted ones are dropped by the loop below.
        ss.SelectOnScreen()

        ' The arrays start at the size of the selection and grow by one per accepted entity; only
        ' indexes below i are used afterwards.
        ReDim ItemsSelected(ss.Count - 1)
        ReDim varPnto(2, ss.Count - 1)

        Dim j As Integer
        For j = 0 To ss.Count - 1
            Dim ent As Object = ss.Item(j)
            Dim objName As String = ent.ObjectName

            If objName = "AcDbPolyline" Or
           objName = "AcDbCircle" Or
           objName = "AcDbHatch" Or
           objName = "AcDbBlockReference" Or
           objName = "AcDbMText" Then
                ' Accepted entities are packed without gaps. With a selection of a line, a circle
                ' and a polyline, the circle goes into slot 0, the polyline into slot 1, and i
                ' ends at 2.
                Dim punto As Object = ObtenerPuntoEntidad(ent)
                ItemsSelected(i) = ent
                varPnto(0, i) = punto(0)
                varPnto(1, i) = punto(1)
                varPnto(2, i) = punto(2)
                ent.Visible = False
                i = i + 1
                ReDim Preserve ItemsSelected(i)
                ReDim Preserve varPnto(2, i)
            End If
        Next

        ' Now process selected entities
        For j = 0 To i - 1 'Polilineas

            ItemsSelected(j).Visible = True
            ItemsSelected(j).Copy()
            ItemsSelected(j).Layer = myObjectResum.Name

            Dim Longitud_Poli As Double, decimales As Integer, objResum As Object

            Select Case formActual.CmbPrecision.SelectedItem.ToString
                Case "0" : decimales = 0
                Case "0.00" : decimales = 2
                Case "0.000" : decimales = 3
            End Select

            If formActual.CmbCuantificar.Text = "Longitud" Then
                Select Case ItemsSelected(j).ObjectName
                    Case "AcDbCircle"
                        Longitud_Poli = Math.Round(ItemsSelected(j).Circumference, decimales) * CDbl(formActual.TxtEscalaDWG.Text)

                    Case "AcDbHatch"
                        MsgBox("No se puede obtener el perímetro de este elemento.")
                        ' As in CuantificaLibreVar2, this skip happens before the consecutive
                        ' number is advanced, so the next entity gets the number the hatch would
                        ' have used.
                        Continue For
                    Case Else
                        Longitud_Poli = Math.Round(ItemsSelected(j).Length, decimales) * CDbl(formActual.TxtEscalaDWG.Text)
                End Select

            End If
            If formActual.CmbCuantificar.Text = "Superficie" Then
                Longitud_Poli = Math.Round(ItemsSelected(j).Area, decimales) * (CDbl(formActual.TxtEscalaDWG.Text) ^ 2)
            End If
            If formActual.CmbCuantificar.Text = "Piezas" Then
                Longitud_Poli = Convert.ToDouble(Math.Round(1, decimales))
            End If
            vertexCollection(0) = varPnto(0, j)
            vertexCollection(1) = varPnto(1, j)
            vertexCollection(2) = varPnto(2, j)
            objResum = acadDoc.ModelSpace.AddMText(vertexCollection, 30, etiqueta & "-" & formActual.TxtConsecutivo.Text & " (" & Math.Round(Longitud_Poli, 2) & ")")
            objResum.ScaleEntity(vertexCollection, CDbl(formActual.TxtTamanoEtiqueta.Text))
            acadApp.Visible = True
            acadApp.WindowState = 3

            escribirDatosLibre(workbookActivo, Longitud_Poli, etiqueta & "-" & formActual.TxtConsecutivo.Text, acadDoc.Name, datosA)
            formActual.TxtConsecutivo.Text = formActual.TxtConsecutivo.Text + 1

        Next

        DeOptimizeCode()
        formActual.CargarEtiquetas()
        formActual.Show()
        formActual.BringToFront()
    End Sub

    ''' <summary>
    ''' Picks a label anchor for an entity: the first vertex of a polyline, the center of a circle,
    ''' the insertion point of a block reference or MText, or the midpoint of a hatch's MinPoint and
    ''' MaxPoint bounds. Z falls back to 0 when the point has only two coordinates, as a lightweight
    ''' polyline vertex does. An unreadable ObjectName returns the zeroed array, and an unlisted
    ''' type returns (0, 0, 0).
    ''' </summary>
    Public Function ObtenerPuntoEntidad(ent As Object) As Double()
        Dim punto(2) As Double
        Dim tipo As String = ""
        Try
            tipo = ent.ObjectName
        Catch
            Return punto
        End Try

        Dim x As Double = 0.0
        Dim y As Double = 0.0
        Dim z As Double = 0.0

        Select Case tipo
            Case "AcDbPolyline"
                Dim coords As Object = ent.Coordinate(0)
                x = coords(0)
                y = coords(1)
                z = If(coords.Length >= 3, coords(2), 0.0)
            Case "AcDbCircle"
                Dim center = ent.Center
                x = center(0)
                y = center(1)
                z = If(center.Length >= 3, center(2), 0.0)
            Case "AcDbBlockReference", "AcDbMText"
                Dim insPt = ent.InsertionPoint
                x = insPt(0)
                y = insPt(1)
                z = If(insPt.Length >= 3, insPt(2), 0.0)
            Case "AcDbHatch"
                Dim bounds = ent.Bounds
                Dim pt1 = bounds.MinPoint
                Dim pt2 = bounds.MaxPoint
                x = (pt1(0) + pt2(0)) / 2
                y = (pt1(1) + pt2(1)) / 2
                z = (pt1(2) + pt2(2)) / 2
        End Select

        Return {x, y, z}
    End Function

    ''' <summary>
    ''' Sets TxtConsecutivo to one more than the highest number already used with the label prefix
    ''' selected in the form, reading column D of the active sheet. Labels "A-3", "A-7" and "B-9"
    ''' with prefix "A" give 8, and with no match the result is 1.
    ''' </summary>
    Public Sub CargarSecuencial()
        OptimizeCode()

        Dim x As Integer, ultConsecutivo As Integer, h As Integer
        Dim consecAltServ As String

        ultConsecutivo = 0

        formActual.TxtConsecutivo.Text = "1"

        x = 21
        Do
            ' The range test keeps ten bands of 46 rows, one starting every 62 rows: 19–64,
            ' 81–126, and so on up to 577–622. Because x starts at 21, the first band is read from
            ' row 21, and rows such as 65–80 are skipped. Empty cells in column D are ignored.
            If excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value <> "" And ((x > 19 Or x = 19) And (x < 64 Or x = 64) Or (x > 81 Or x = 81) And (x < 126 Or x = 126) Or (x > 143 Or x = 143) And (x < 188 Or x = 188) Or (x > 205 Or x = 205) And (x < 250 Or x = 250) Or (x > 267 Or x = 267) And (x < 312 Or x = 312) Or (x > 329 Or x = 329) And (x < 374 Or x = 374) Or (x > 391 Or x = 391) And (x < 436 Or x = 436) Or (x > 453 Or x = 453) And (x < 498 Or x = 498) Or (x > 515 Or x = 515) And (x < 560 Or x = 560) Or (x > 577 Or x = 577) And (x < 622 Or x = 622)) Then
                If InStr(excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value, "-") = 0 Then
                    consecAltServ = excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value
                    h = 0
                Else
                    ' A label such as "A-12" splits into prefix "A" and number 12, and "A-B-3"
                    ' into "A-B" and 3. The part after the last "-" is converted with CInt. A
                    ' label without "-" counts as number 0.
                    consecAltServ = Left(excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value, InStrRev(excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value, "-") - 1)
                    h = CInt(Right(excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value, Len(excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value) - InStrRev(excelApp.ActiveWorkbook.ActiveSheet.Cells(x, 4).Value, "-")))
                End If
                ' Only an exact prefix match counts, and a label without "-" can never raise the
                ' maximum because its number is 0.
                If ultConsecutivo < h And formActual.CmbEtiqueta.Text = consecAltServ Then
                    ultConsecutivo = h
                End If
            End If
            x += 1
        Loop Until x > 622

        formActual.TxtConsecutivo.Text = ultConsecutivo + 1
        DeOptimizeCode()
        Exit Sub
    End Sub

    Public Sub escribirDatosLibre(Hoja As String, largo As Double, etiqueta As String, layoutACAD As String, datos() As Double)
        OptimizeCode()

        Dim x As Integer
        Dim encontreHoja As Boolean

        encontreHoja = False

        x = 21 'Comienza en la 21
        Do
            If excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 4).Value = "" And ((x > 19 Or x = 19) And (x < 64 Or x = 64) Or (x > 81 Or x = 81) And (x < 126 Or x = 126) Or (x > 143 Or x = 143) And (x < 188 Or x = 188) Or (x > 205 Or x = 205) And (x < 250 Or x = 250) Or (x > 267 Or x = 267) And (x < 312 Or x = 312) Or (x > 329 Or x = 329) And (x < 374 Or x = 374) Or (x > 391 Or x = 391) And (x < 436 Or x = 436) Or (x > 453 Or x = 453) And (x < 498 Or x = 498) Or (x > 515 Or x = 515) And (x < 560 Or x = 560) Or (x > 577 Or x = 577) And (x < 622 Or x = 622)) Then
                excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 3).Value = layoutACAD
                excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 4).Value = etiqueta
                excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 5).Formula = largo
                ' A zero in datos means no value, and the cell is left alone. Whenever the target
                ' cell already shows text, a warning is shown and the old content stays, even when
                ' the new value is zero.
                Dim cbx As Boolean = datos(0) <> 0
                If cbx And excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 6).Text = "" Then
                    excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 6).Value = datos(0)
                Else
                    If excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 6).Text <> "" Then
                        MsgBox("La columna Ancho ya tiene datos, verifique.")
                    End If
                End If
                cbx = datos(1) <> 0
                If cbx And excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 7).Text = "" Then
                    excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 7).Value = datos(1)
                Else
                    If excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 7).Text <> "" Then
                        MsgBox("La columna Alto ya tiene datos, verifique.")
                    End If
                End If
                cbx = datos(2) <> 0
                If cbx And excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 8).Text = "" Then
                    excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 8).Value = datos(2)
                Else
                    If excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 8).Text <> "" Then
                        MsgBox("La columna Piezas ya tiene datos, verifique.")
                    End If
                End If
                cbx = datos(3) <> 0
                If cbx And excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 9).Text = "" Then
                    excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 9).Value = datos(3)
                Else
                    If excelApp.ActiveWorkbook.Sheets(Hoja).Cells(x, 9).Text <> "" Then
                        MsgBox("La columna Factor ya tiene datos, verifique.")
                    End If
                End If
                ' Setting x to 622 makes the increment below end the loop, so only the first free
                ' row is filled.
                x = 622
                encontreHoja = True
            Else
                ' When row 622 is reached without finding a free row, nothing is written and the
                ' user is warned that the sheet is full.
                If encontreHoja = False And x = 622 Then
                    MsgBox(" **** ALERTA **** " & vbNewLine & " Hoja:  " & Hoja & " " & vbNewLine & " Se lleno la hoja y no se guardaron los datos, cambie de hoja o no se guardaran los siguientes datos.")
                End If
            End If
            x += 1
        Loop Until x > 622

        DeOptimizeCode()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Builds or refreshes a "Resumen" index sheet in the active workbook. Each worksheet not on
    ''' the exclusion list gets a numbered row containing a link to its K6, four descriptive fields
    ''' and its J625 value. Each such sheet also receives, in its own K6, a link back to its Resumen
    ''' row. Rows start at 2 and follow the order of Worksheets, where the newly placed Resumen
    ''' sheet comes first and is skipped by name.
    ''' </summary>
    Public Sub CrearRes()
        Dim rest As Worksheet
        Dim wbDest As Object
        Dim StartRow As Long
        Dim strHoja As String
        Dim Hoja As Worksheet, fila As Integer

        OptimizeCode()

        wbDest = excelApp.ActiveWorkbook
        ' A missing Resumen sheet only leaves rest as Nothing, which selects the creation branch
        ' below.
        On Error Resume Next
        rest = wbDest.Worksheets("Resumen")
        On Error GoTo 0

        wbDest.Worksheets("NUMGEN").Visible = False

        If rest Is Nothing Then
            wbDest.Worksheets.Add(Before:=wbDest.Worksheets(1)).Name = "Resumen"
        Else
            ' An existing sheet is reused, and only A2:G51 is cleared, which covers 50 index rows.
            wbDest.Worksheets("Resumen").Range("A2:G51").ClearContents()
        End If

        wbDest.Worksheets("Resumen").Range("B1").value = "GENERADOR"
        StartRow = 2
        fila = 1
        strHoja = "K6"

        For Each Hoja In wbDest.Worksheets
            If Hoja.Name <> "Resumen" And Hoja.Name <> "Generales" And Hoja.Name <> "NUMGEN" And Hoja.Name <> "listas" And Hoja.Name <> "CatGeneral" And Hoja.Name <> "Partida" And Hoja.Name <> "CUADRO DE CARGAS" And Hoja.Name <> "GenPre" And Hoja.Name <> "Configuracion" And Hoja.Name <> "NotasVersion" And Hoja.Name <> "listas (2)" Then
                With wbDest.Worksheets("Resumen")
                    .Hyperlinks.Add(Anchor:=.Cells(StartRow, 2), Address:="", SubAddress:="'" & Hoja.Name & "'!K6", TextToDisplay:=Hoja.Name)
                    ' B16 decides where the descriptive fields come from. For these codes they are
                    ' read from C19, I19, C20 and I20; for any other value, from B16, B17, C16 and
                    ' K16.
                    If (Hoja.Range("B16").Value = "FC" Or Hoja.Range("B16").Value = "fc" Or Hoja.Range("B16").Value = "FUERA DE CATALOGO" Or Hoja.Range("B16").Value = "ODB") Then
                        .Cells(StartRow, 3) = Hoja.Range("C19").Value
                        .Cells(StartRow, 4) = Hoja.Range("I19").Value
                        .Cells(StartRow, 5) = Hoja.Range("C20").Value
                        .Cells(StartRow, 6) = Hoja.Range("I20").Value
                    Else
                        .Cells(StartRow, 3) = Hoja.Range("B16").Value
                        .Cells(StartRow, 4) = Hoja.Range("B17").Value
                        .Cells(StartRow, 5) = Hoja.Range("C16").Value
                        .Cells(StartRow, 6) = Hoja.Range("K16").Value
                    End If
                    .Cells(StartRow, 1) = fila
                    .Cells(StartRow, 7) = Hoja.Range("J625").Value
                End With
                ' Adds a link at the same K6 that the index row targets, pointing to column B of
                ' that Resumen row. For the third listed sheet, its row is 4 and its K6 links to
                ' Resumen!B4.
                Hoja.Hyperlinks.Add(Hoja.Range(strHoja), "", "Resumen!B" & StartRow, , "Resumen")
                fila += 1
                StartRow += 1
            End If
        Next
        DeOptimizeCode()
        rest = Nothing
    End Sub
    ''' <summary>
    ''' Returns the open workbook whose name matches strName exactly, or Nothing when none does.
    ''' DeOptimizeCode runs on both paths, so Excel's normal settings come back even if the caller
    ''' had turned them off.
    ''' </summary>
    Public Function GetOpenendWorkbook(strName As String) As Workbook
        Dim Wb As Workbook

        OptimizeCode()

        For Each Wb In excelApp.Workbooks
            If Wb.Name = strName Then
                DeOptimizeCode()
                Return Wb
            End If
        Next Wb

        DeOptimizeCode()
        Return Nothing
    End Function
    Public Sub Capturar_Croquis()
        ScreenshotModule.CapturarVentanaAutoCAD() ' LLAMA AL NUEVO MÉTODO
        Return
    End Sub

    ' Método para la acción de "espera" totalmente asíncrona
    Public Async Function Wait(milisecDelay As Object) As Task
        ' The returned Task completes after the delay without blocking the thread, so a caller
        ' must Await it; a call that ignores the Task returns at once. The Object argument is
        ' resolved at run time against Task.Delay's overloads.
        Await Task.Delay(milisecDelay)
    End Function

End Module
