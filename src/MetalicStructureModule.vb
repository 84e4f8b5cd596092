''' <summary>
''' Profile state lives in module fields and the form's controls. arregloPe holds one column per
''' profile: row 0 profile (CmbPerfilImca's text, e.g. "IPR-200x15"), 1 last used consecutive, 2
''' family sheet of "Perfiles acero.xlsx", 3 kg/m, 4 perimeter in m, 5 grade, 6 to 8 RGB color.
''' Profiles are columns because ReDim Preserve can only resize the last dimension.
''' </summary>
Module MetalicStructureModule

#Region "Variables"

#Region "Estructura Metalica"

    ''' <summary>
    ''' Read from the ribbon when the module is first used. InitializeFormMetalicEstructureReference
    ''' reads it again for a form made anew.
    ''' </summary>
    Public formEMC As FormEstructuraMetalica = CuantificadorGDRibbon.myFormEstructuraMetalica
    Public arregloPe As String(,)
    Public emcColorR As Integer
    Public emcColorG As Integer
    Public emcColorB As Integer
    ''' <summary>
    ''' False until a color is chosen or loaded with a profile.
    ''' </summary>
    Public emcColorElegido As Boolean

    ''' <summary>
    ''' Hidden sheet that keeps the profile list. No name is left out of both CrearRes's summary
    ''' and CreaPDFhojas2's export without already holding other data (GenPre takes the cédulas
    ''' and GuardarDatosIER clears it whole; Resumen, Generales, listas, CatGeneral, Partida and
    ''' CUADRO DE CARGAS are the workbook's own sheets). Configuracion is left out of CrearRes's
    ''' summary (not of CreaPDFhojas2's export) and names what it keeps; GuardarDatosEMC clears
    ''' only the rows the list takes.
    ''' </summary>
    Public Const hojaPerfiles As String = "Configuracion"

#End Region

#End Region

#Region "Functions"

    Friend Sub InitializeFormMetalicEstructureReference()
        formEMC = CuantificadorGDRibbon.myFormEstructuraMetalica
    End Sub

#Region "Estructura Metalica"

    Public Sub LoadWorksheetLists()
        ' The form's Load calls this before InitializeFormMetalicEstructureReference, so the
        ' reference is taken here too; otherwise a form made anew would fill the old form's lists.
        InitializeFormMetalicEstructureReference()
        OptimizeCode()
        Dim wbLibro As Object
        wbLibro = excelApp.ActiveWorkbook
        ' Only visible sheets are offered; the hidden ones (GenPre, Configuracion...) take no rows.
        For Each h As Object In wbLibro.Worksheets
            If h.Visible = True Then
                formEMC.CmbHojaA50.Items.Add(h.Name)
                formEMC.CmbHojaA36.Items.Add(h.Name)
                formEMC.CmbPerimetro.Items.Add(h.Name)
            End If
        Next
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' The layer made by EMCCverificacion takes this color, and its labels with it.
    ''' </summary>
    Public Sub EstablecerColorEMC(selectedColor As Color)
        emcColorR = selectedColor.R
        emcColorG = selectedColor.G
        emcColorB = selectedColor.B
        emcColorElegido = True
    End Sub

    ''' <summary>
    ''' Looks perfil up in columns 1 (metric) and 2 (imperial) of sheet Hoja from row 4, ignoring
    ''' case; columns 3 and 4 give kg/m and the perimeter in m. A size not found leaves both at 0
    ''' and the labels empty.
    ''' </summary>
    Public Sub BuscaDatosEMC(Hoja As String, ByRef peso As Double, ByRef perimetro As Double, perfil As String)
        OptimizeCode()
        Dim wbPerfiles As Object
        Dim fila As Integer = 4
        wbPerfiles = GetOpenendWorkbook("Perfiles acero.xlsx")
        peso = 0
        perimetro = 0
        If wbPerfiles IsNot Nothing And Hoja <> "" Then
            While wbPerfiles.Worksheets(Hoja).Cells(fila, 1).Value <> ""
                If LCase(wbPerfiles.Worksheets(Hoja).Cells(fila, 1).Value) = LCase(perfil) Or LCase(wbPerfiles.Worksheets(Hoja).Cells(fila, 2).Value) = LCase(perfil) Then
                    peso = wbPerfiles.Worksheets(Hoja).Cells(fila, 3).Value
                    perimetro = wbPerfiles.Worksheets(Hoja).Cells(fila, 4).Value
                End If
                fila = fila + 1
            End While
        End If
        If peso = 0 Then
            formEMC.LblPeso.Text = ""
            formEMC.LblPerimetro.Text = ""
        Else
            formEMC.LblPeso.Text = peso
            formEMC.LblPerimetro.Text = perimetro
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' A profile needs its size looked up (LblPeso is emptied whenever the text changes), a
    ''' numeric consecutive and a color.
    ''' </summary>
    Private Function PerfilValido() As Boolean
        If formEMC.CmbPerfilImca.Text = "" Or formEMC.LblPeso.Text = "" Then
            MsgBox("Falta el perfil: escriba la denominación y elija una medida de la lista.", MsgBoxStyle.Exclamation, "¡Alerta!")
        ElseIf IsNumeric(formEMC.TxtConsecutivo.Text) = False Then
            MsgBox("El consecutivo tiene que ser un valor numérico.", MsgBoxStyle.Exclamation, "¡Alerta!")
        ElseIf emcColorElegido = False Then
            MsgBox("Falta seleccionar el color del trazo.", MsgBoxStyle.Exclamation, "¡Alerta!")
        Else
            Return True
        End If
        Return False
    End Function

    Private Sub GuardarPerfil(indice As Integer)
        arregloPe(0, indice) = formEMC.CmbPerfilImca.Text
        ' Row 1 holds the last consecutive used; the form shows the next one.
        arregloPe(1, indice) = CInt(formEMC.TxtConsecutivo.Text) - 1
        arregloPe(2, indice) = formEMC.Hoja
        arregloPe(3, indice) = formEMC.peso
        arregloPe(4, indice) = formEMC.perimetro
        arregloPe(5, indice) = formEMC.CmbGrado.Text
        arregloPe(6, indice) = emcColorR
        arregloPe(7, indice) = emcColorG
        arregloPe(8, indice) = emcColorB
    End Sub

    ''' <summary>
    ''' LblPerfilCount holds the number of profiles and LblPerfilCurrent the shown one, 1-based.
    ''' </summary>
    Public Sub EMCAverificacion()
        OptimizeCode()
        If PerfilValido() Then
            Dim numero As Integer = CInt(formEMC.LblPerfilCount.Text)
            ' The first profile rebuilds the array; each later one adds the column numero.
            If numero = 0 Then
                ReDim arregloPe(8, 0)
            Else
                ReDim Preserve arregloPe(8, numero)
            End If
            GuardarPerfil(numero)
            formEMC.LblPerfilCount.Text = numero + 1
            formEMC.LblPerfilCurrent.Text = numero + 1
            formEMC.ChkPeso.Checked = True
        End If
        DeOptimizeCode()
    End Sub

    Public Sub EditarEMC(indice As Integer)
        OptimizeCode()
        If PerfilValido() Then
            GuardarPerfil(indice)
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' 0-based index of the profile the form shows, kept within the numero profiles.
    ''' </summary>
    Public Function CompruebaEMC(numero As Integer) As Integer
        Dim actual As Integer = Val(formEMC.LblPerfilCurrent.Text)
        If actual < 1 Then actual = 1
        If actual > numero Then actual = numero
        Return actual - 1
    End Function

    Public Sub CargarEMC(indice As Integer)
        OptimizeCode()
        formEMC.LblPerfilCurrent.Text = indice + 1
        ' Hoja is set before the text, because the TextChanged it raises lists Hoja's sizes. That
        ' handler also empties the labels and restarts the consecutive, so they are set after it.
        formEMC.Hoja = arregloPe(2, indice)
        formEMC.CmbPerfilImca.Text = arregloPe(0, indice)
        formEMC.TxtConsecutivo.Text = CInt(arregloPe(1, indice)) + 1
        formEMC.peso = CDbl(arregloPe(3, indice))
        formEMC.perimetro = CDbl(arregloPe(4, indice))
        formEMC.LblPeso.Text = formEMC.peso
        formEMC.LblPerimetro.Text = formEMC.perimetro
        formEMC.CmbGrado.Text = arregloPe(5, indice)

        Dim col As Color = Color.FromArgb(CInt(arregloPe(6, indice)), CInt(arregloPe(7, indice)), CInt(arregloPe(8, indice)))
        EstablecerColorEMC(col)
        formEMC.BtnColorTrazoSelect.BackColor = col
        formEMC.ChkPeso.Checked = True
        DeOptimizeCode()
    End Sub

    Public Sub SubeEMC()
        ' Next profile, wrapping from the last to the first.
        If CInt(formEMC.LblPerfilCurrent.Text) < CInt(formEMC.LblPerfilCount.Text) Then
            CargarEMC(CInt(formEMC.LblPerfilCurrent.Text))
        Else
            CargarEMC(0)
        End If
    End Sub

    Public Sub BajaEMC()
        ' Previous profile, wrapping from the first to the last.
        If CInt(formEMC.LblPerfilCurrent.Text) - 1 < 1 Then
            CargarEMC(CInt(formEMC.LblPerfilCount.Text) - 1)
        Else
            CargarEMC(CInt(formEMC.LblPerfilCurrent.Text) - 2)
        End If
    End Sub

    Public Sub EliminarPerfil()
        OptimizeCode()
        Dim numero As Integer = CInt(formEMC.LblPerfilCount.Text) - 1
        Dim actual As Integer = CompruebaEMC(numero + 1)
        Dim iX, fila As Integer
        formEMC.LblPerfilCount.Text = numero
        If numero = 0 Then
            ' With no profiles left the array is released and the fields emptied.
            arregloPe = Nothing
            formEMC.LblPerfilCurrent.Text = 0
            formEMC.CmbPerfilImca.Text = ""
            formEMC.LblPeso.Text = ""
            formEMC.LblPerimetro.Text = ""
        Else
            ' The columns after the removed one move one place left, then the last is dropped; the
            ' previous profile is shown (the first, when the first was removed).
            For iX = actual To numero - 1
                For fila = 0 To 8
                    arregloPe(fila, iX) = arregloPe(fila, iX + 1)
                Next
            Next
            ReDim Preserve arregloPe(8, numero - 1)
            CargarEMC(Math.Max(actual - 1, 0))
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Writes the list to the hidden sheet hojaPerfiles as GuardarDatosIER writes GenPre: one
    ''' column per profile, rows 2 to 10 its fields, and A1 the last column index.
    ''' </summary>
    Public Sub GuardarDatosEMC()
        OptimizeCode()
        Dim [iF], fila As Integer
        Dim ws As Object
        Dim aDoc As String
        ws = excelApp.ActiveWorkbook
        aDoc = ws.ActiveSheet.Name
        ' The first save makes the sheet. Add makes it the active sheet, so the user's sheet is
        ' selected again before the new one is hidden.
        If SheetExists(ws, hojaPerfiles) = False Then
            ws.Worksheets.Add(Before:=ws.Worksheets(1)).Name = hojaPerfiles
            ws.Sheets(aDoc).Select
            ws.Sheets(hojaPerfiles).Visible = False
        End If
        ' Whole rows are cleared so columns from a longer earlier save do not survive.
        ws.Sheets(hojaPerfiles).Range("1:10").ClearContents()

        For [iF] = 0 To UBound(arregloPe, 2)
            For fila = 0 To 8
                ws.Sheets(hojaPerfiles).Cells(fila + 2, [iF] + 1).Value = arregloPe(fila, [iF])
            Next
        Next
        ws.Sheets(hojaPerfiles).Cells(1, 1).Value = UBound(arregloPe, 2)
        DeOptimizeCode()
    End Sub

    Public Sub CargarPerfiles()
        OptimizeCode()
        Dim iX, fila, ultimo As Integer
        Dim wbLibro As Object
        wbLibro = excelApp.ActiveWorkbook
        ' A1 holds the last column index written by GuardarDatosEMC.
        If SheetExists(wbLibro, hojaPerfiles) = False OrElse IsNumeric(wbLibro.Sheets(hojaPerfiles).Cells(1, 1).Value) = False Then
            MsgBox("No hay perfiles guardados en este libro.", MsgBoxStyle.Information)
        Else
            ultimo = CInt(wbLibro.Sheets(hojaPerfiles).Cells(1, 1).Value)
            ReDim arregloPe(8, ultimo)
            For iX = 0 To ultimo
                For fila = 0 To 8
                    arregloPe(fila, iX) = wbLibro.Sheets(hojaPerfiles).Cells(fila + 2, iX + 1).Value
                Next
            Next
            formEMC.LblPerfilCount.Text = ultimo + 1
            CargarEMC(0)
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Quantifies one member: the polyline the user draws in AutoCAD goes on the layer "GD-" and
    ''' the profile, is labelled "profile-consecutive (length)" and gives the weight row and, with
    ''' ChkPerimetro, the painted-surface row. datosPeso and datosPerimetro are those rows' extra
    ''' values (columns F onwards).
    ''' </summary>
    Public Sub EMCCverificacion(datosPeso() As Double, datosPerimetro() As Double)
        OptimizeCode()
        Dim wbLibro As Object
        Dim hojaPeso As String
        wbLibro = excelApp.ActiveWorkbook
        ' The grade chooses the sheet that takes the weight row.
        If formEMC.CmbGrado.Text = "A-36" Then
            hojaPeso = formEMC.CmbHojaA36.Text
        Else
            hojaPeso = formEMC.CmbHojaA50.Text
        End If

        ' The first missing entry is named, and nothing is picked or written.
        Dim aviso As String = ""
        If formEMC.CmbPerfilImca.Text = "" Or formEMC.LblPeso.Text = "" Then
            aviso = "Falta el perfil: escriba la denominación y elija una medida de la lista."
        ElseIf SheetExists(wbLibro, hojaPeso) = False Then
            aviso = "Falta la hoja de Excel para el grado " & formEMC.CmbGrado.Text & ", elija una hoja del libro."
        ElseIf formEMC.ChkPerimetro.Checked And SheetExists(wbLibro, formEMC.CmbPerimetro.Text) = False Then
            aviso = "Falta la hoja de Excel para el perímetro, elija una hoja del libro."
        ElseIf emcColorElegido = False Then
            aviso = "Falta seleccionar el color del trazo."
        ElseIf IsNumeric(formEMC.TxtDesperdicio.Text) = False Or IsNumeric(formEMC.TxtEtiqueta.Text) = False Or IsNumeric(formEMC.TxtEscalaDWG.Text) = False Or IsNumeric(formEMC.TxtConsecutivo.Text) = False Then
            aviso = "Desperdicio, etiqueta, escala DWG y consecutivo tienen que ser valores numéricos."
        End If
        If aviso <> "" Then
            MsgBox(aviso, MsgBoxStyle.Exclamation, "¡Alerta!")
            DeOptimizeCode()
            Exit Sub
        End If

        conectarAutoCAD()
        If acadApp Is Nothing Or acadDoc Is Nothing Then GoTo saliendo
        EstablecerColorAcad(emcColorR, emcColorG, emcColorB)

        Dim perfil As String = formEMC.CmbPerfilImca.Text
        Dim conteo As Integer = CInt(formEMC.TxtConsecutivo.Text)
        Dim NewLayer As Object
        Dim pnt As Object
        Dim segmento As Object
        Dim tlMText As Object
        Dim vertices As Integer
        Dim xCoord, yCoord, largo As Double
        Dim point(3) As Double
        Dim cord(1) As Double
        Dim ptEtiqueta(2) As Double

        AppActivate(acadApp.Caption)

        ' A lineweight of 30 is 0.30 mm. The layer is made current so the polyline and its label
        ' land on it.
        NewLayer = acadDoc.Layers.Add("GD-" & perfil)
        NewLayer.Lineweight = 30
        NewLayer.TrueColor = colorAcad
        Call CallByName(acadDoc, "ActiveLayer", VbLet, NewLayer)

        ' Cancelling either of the first two prompts jumps to saliendo, so nothing is drawn or
        ' written and the consecutive stays.
        On Error GoTo saliendo
        pnt = acadDoc.Utility.GetPoint(, "Primer vertice: ")
        point(0) = pnt(0)
        point(1) = pnt(1)
        pnt = acadDoc.Utility.GetPoint(, "Segundo vertice: ")
        point(2) = pnt(0)
        point(3) = pnt(1)
        xCoord = point(0) + point(2)
        yCoord = point(1) + point(3)
        vertices = 2
        segmento = acadDoc.ModelSpace.AddLightWeightPolyline(point)
        Do
            ' The loop ends only when GetPoint raises, on Enter or Esc. vertices is the vertex
            ' count, so AddVertex at that index appends.
            On Error GoTo finSegmentos
            pnt = acadDoc.Utility.GetPoint(, "Siguiente vertice: ")
            cord(0) = pnt(0)
            cord(1) = pnt(1)
            xCoord = xCoord + pnt(0)
            yCoord = yCoord + pnt(1)
            Call segmento.AddVertex(vertices, cord)
            vertices = vertices + 1
        Loop
finSegmentos:
        ' The length is scaled by the DWG scale, and the label goes at the mean of the vertices.
        ' Example: picks (0,0), (10,0), (10,5) at scale 1 give 15 and a label at (6.67, 1.67).
        largo = segmento.Length * CDbl(formEMC.TxtEscalaDWG.Text)
        ptEtiqueta(0) = xCoord / vertices
        ptEtiqueta(1) = yCoord / vertices
        ptEtiqueta(2) = 0
        tlMText = acadDoc.ModelSpace.AddMText(ptEtiqueta, 30, perfil & "-" & conteo & " (" & Math.Round(largo, 2) & ")")
        tlMText.ScaleEntity(ptEtiqueta, formEMC.TxtEtiqueta.Text)

        acadApp.Visible = True
        acadApp.WindowState = 3

        ' Weight: length × kg/m × waste factor. Painted surface: length × perimeter.
        escribirDatosEMC(acadDoc.Name, hojaPeso, largo * formEMC.peso * CDbl(formEMC.TxtDesperdicio.Text), perfil & "-" & conteo, datosPeso)
        If formEMC.ChkPerimetro.Checked Then
            escribirDatosEMC(acadDoc.Name, formEMC.CmbPerimetro.Text, largo * formEMC.perimetro, perfil & "-" & conteo, datosPerimetro)
        End If

        ' The consecutive is kept in the shown profile when it is the list's current one, so a
        ' save carries it.
        If CInt(formEMC.LblPerfilCount.Text) > 0 Then
            If arregloPe(0, CompruebaEMC(CInt(formEMC.LblPerfilCount.Text))) = perfil Then
                arregloPe(1, CompruebaEMC(CInt(formEMC.LblPerfilCount.Text))) = conteo
            End If
        End If
        formEMC.TxtConsecutivo.Text = conteo + 1
saliendo:
        DeOptimizeCode()
    End Sub

    Private Sub escribirDatosEMC(documentoAutoCAD As String, Hoja As String, cantidad As Double, etiqueta As String, datos() As Double)
        Dim Linea As Integer
        Dim k As Integer
        Dim Encontre As Boolean = False
        Dim columnas() As String = {"Ancho", "Alto", "Piezas", "Factor"}
        Dim wbLibro As Object
        wbLibro = excelApp.ActiveWorkbook
        Linea = 21
        Do
            ' The same ten 46-row blocks as escribirDatosLibre, 62 rows apart (19–64, 81–126 …
            ' 577–622), from row 21. The first row whose column D is empty takes C = AutoCAD
            ' document, D = label, E = quantity and F onwards the extra values.
            If wbLibro.Sheets(Hoja).Cells(Linea, 4).Value = "" And (Linea - 19) Mod 62 <= 45 Then
                wbLibro.Sheets(Hoja).Cells(Linea, 3).Value = documentoAutoCAD
                wbLibro.Sheets(Hoja).Cells(Linea, 4).Value = etiqueta
                wbLibro.Sheets(Hoja).Cells(Linea, 5).Formula = cantidad
                For k = 0 To UBound(datos)
                    ' A zero means "not given". A cell that already holds a value is kept.
                    If datos(k) <> 0 Then
                        If IsNothing(wbLibro.Sheets(Hoja).Cells(Linea, 6 + k).Value) Then
                            wbLibro.Sheets(Hoja).Cells(Linea, 6 + k).Value = datos(k)
                        Else
                            MsgBox("La columna " & columnas(k) & " ya tiene datos, verifique.")
                        End If
                    End If
                Next
                ' Jumping to 622 ends the loop after the first free row.
                Linea = 622
                Encontre = True
            ElseIf Encontre = False And Linea = 622 Then
                MsgBox(" **** ALERTA **** " & vbNewLine & " Hoja:  " & Hoja & " " & vbNewLine & " Se lleno la hoja y no se guardaron los datos, cambie de hoja o no se guardaran los siguientes datos.", MsgBoxStyle.OkOnly)
            End If
            Linea = Linea + 1
        Loop While Linea <= 622
    End Sub

#End Region

#End Region

End Module
