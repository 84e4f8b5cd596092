' Macros that act on the active workbook of the shared excelApp object: deleting rows that are
' blank in the active column, reporting whether a sheet is empty, renaming and zooming the sheets
' from the active one onward, colouring a tab, exporting report sheets to PDF, saving a chosen
' template as a new macro-enabled workbook, and opening a tracking workbook. Each routine starts
' from excelApp.ActiveWorkbook and its active sheet, so its result depends on what the user has
' active. Most routines pair OptimizeCode at entry with DeOptimizeCode at exit, but
' CambiarColorHoja, AbrirGenerador and CargarCtrlAvg call DeOptimizeCode first.
Imports System.Windows.Forms
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Module ToolsModule

    ''' <summary>
    ''' Runs under On Error Resume Next, so a failing step is skipped and the rest still runs;
    ''' SpecialCells raises an error when the column has no blank cell, and then no row is deleted.
    ''' </summary>
    Public Sub ElimFilaV()
        OptimizeCode()
        On Error Resume Next
        Dim libro As Object
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        Dim FilUsada As Integer
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        ' The blank cells come from the used range of the active cell's column. Whole rows are
        ' deleted, so data in other columns of those rows is lost too.
        colfilAct.Columns(colfilAct.ActiveCell.Column).SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
        ' The autofit height comes from the count of non-empty cells in column A. Example: 40
        ' filled cells give the range "1:40".
        FilUsada = colfilAct.WorksheetFunction.CountA(LibroAct.Range("A:A"))
        LibroAct.Range("1:" & FilUsada).EntireRow.AutoFit()
        ' Moves the selection up to the edge of its data region.
        libro.Application.Selection.End(Excel.XlDirection.xlUp).Select()
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' The sheet counts as empty only when UsedRange has no non-empty cell and the sheet has no
    ''' shapes; a sheet that holds only a picture is reported as not empty.
    ''' </summary>
    Public Sub CheckSheetEmpty()
        OptimizeCode()
        Dim libro As Object
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        Dim RangoActivo As Excel.Range
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        RangoActivo = LibroAct.UsedRange
        Dim RangoArr As Integer
        RangoArr = excelApp.WorksheetFunction.CountA(RangoActivo)
        If RangoArr = 0 And LibroAct.Shapes.Count = 0 Then
            MsgBox("Hoja vacia", vbInformation, "Grupo CYBETRA")
        Else
            MsgBox("La hoja no esta vacia", vbInformation, "Grupo CYBETRA")
        End If
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Renames the sheets from the active sheet's index to the last as prefix plus 1, 2, 3.
    ''' Example: prefix "P" with sheet 3 of 5 active gives P1, P2 and P3. An empty answer, which
    ''' Cancel also gives, changes nothing.
    ''' </summary>
    Public Sub NombreHojaFG()
        OptimizeCode()
        Dim libro As Object
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        Dim IndSinicio As Integer
        Dim TotalHoj As Integer
        Dim Contador As Integer
        Dim ContSufijo As Integer
        IndSinicio = LibroAct.Index
        TotalHoj = libro.Sheets.Count
        Dim Letra As String
        Letra = InputBox("Indique letra o prefijo a usar!", "Grupo CYBETRA")
        If Letra = "" Then
        Else
            If TotalHoj < 2 Then
                MsgBox("Debe haber por lo menos dos hojas en el libro", vbExclamation, "Grupo CYBETRA")
            Else
                ContSufijo = 1
                For Contador = IndSinicio To TotalHoj
                    On Error Resume Next
                    ' A name Excel rejects, such as a duplicate, is skipped, but the suffix still
                    ' advances for the next sheet.
                    libro.Sheets(Contador).Name = (Letra) & (ContSufijo)
                    ' The For bounds are evaluated once, so changing IndSinicio here does not
                    ' alter the loop.
                    IndSinicio = (IndSinicio) + 1
                    ContSufijo = (ContSufijo) + 1
                    On Error GoTo 0
                Next
            End If
        End If
        DeOptimizeCode()
    End Sub

    Public Sub HojaZoom()
        OptimizeCode()
        Dim libro As Object
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        Dim IndSinicio As Integer
        Dim TotalHoj As Integer
        Dim Contador As Integer
        Dim ValorZoom As Integer
        IndSinicio = LibroAct.Index
        TotalHoj = libro.Sheets.Count
        On Error Resume Next
        ' Input that cannot convert to an Integer raises an error, which is skipped, so ValorZoom
        ' stays 0.
        ValorZoom = InputBox("Indique el valor de zoom que se desea", "Grupo CYBETRA")
        For Contador = IndSinicio To TotalHoj
            On Error Resume Next
            ' Zoom is a window setting, so each sheet must be activated before ActiveWindow.Zoom
            ' applies to it.
            libro.Sheets(Contador).Activate()
            colfilAct.ActiveWindow.Zoom = ValorZoom
            On Error GoTo Finalizar
        Next
        libro.Sheets(IndSinicio).Select()
Finalizar:
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' colorType is untyped and is passed straight to Tab.Color, which expects an RGB colour value.
    ''' </summary>
    Public Sub CambiarColorHoja(colorType)
        DeOptimizeCode()
        Dim libro As Object
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        LibroAct.Tab.Color = colorType
    End Sub


    Public Sub CreaPDFhojas2()
        OptimizeCode()
        On Error Resume Next
        Dim libro As Object
        Dim hoja As Excel.Worksheet
        Dim destino As String
        Dim num_pag As Integer
        Dim fila_rango As String
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        ' PDF names are read from Resumen's column C starting at row 2, one row per exported sheet,
        ' in sheet order, whichever sheet is active.
        num_pag = 2
        For Each hoja In libro.Sheets
            ' Auxiliary and catalogue sheets are skipped; every other sheet is exported, including
            ' hidden ones.
            If hoja.Name <> "Resumen" And hoja.Name <> "Generales" And hoja.Name <> "CatGeneralS" And hoja.Name <> "CatGeneralT" And hoja.Name <> "CatGeneralCB" And hoja.Name <> "listas" And hoja.Name <> "CatGeneralND" And hoja.Name <> "CatGeneral" And hoja.Name <> "Partida" And hoja.Name <> "CUADRO DE CARGAS" And hoja.Name <> "GenPre" And hoja.Name <> "CatGeneralUN" Then
                destino = libro.Path & "\" & libro.Sheets("Resumen").Range("C" & num_pag).Value & ".pdf"
                ' The totals in column J sit every 62 rows, one per page (J66, J128, …). The first
                ' nonzero total followed by a zero one fixes the last page. Example: J128 nonzero
                ' and J190 zero ends the area at L131, which is two pages.
                If hoja.Range("J66").Value <> 0 And hoja.Range("J128").Value = 0 Then
                    fila_rango = "L69"
                ElseIf hoja.Range("J128").Value <> 0 And hoja.Range("J190").Value = 0 Then
                    fila_rango = "L131"
                ElseIf hoja.Range("J190").Value <> 0 And hoja.Range("J252").Value = 0 Then
                    fila_rango = "L193"
                ElseIf hoja.Range("J252").Value <> 0 And hoja.Range("J314").Value = 0 Then
                    fila_rango = "L255"
                ElseIf hoja.Range("J314").Value <> 0 And hoja.Range("J376").Value = 0 Then
                    fila_rango = "L317"
                ElseIf hoja.Range("J376").Value <> 0 And hoja.Range("J438").Value = 0 Then
                    fila_rango = "L379"
                ElseIf hoja.Range("J438").Value <> 0 And hoja.Range("J500").Value = 0 Then
                    fila_rango = "L441"
                ElseIf hoja.Range("J500").Value <> 0 And hoja.Range("J562").Value = 0 Then
                    fila_rango = "L503"
                ElseIf hoja.Range("J562").Value <> 0 And hoja.Range("J624").Value = 0 Then
                    fila_rango = "L565"
                ElseIf hoja.Range("J624").Value <> 0 Then
                    fila_rango = "L627"
                Else
                    ' No quantity on the sheet: its first page only.
                    fila_rango = "L69"
                End If
                Dim tamoric_h As Double
                ' The reference block N19:W64 is taken through LibroAct, the sheet active at
                ' entry, not through hoja.
                tamoric_h = LibroAct.Range(colfilAct.Cells(19, 14), colfilAct.Cells(64, 23)).Height
                Dim tamoric_w As Double
                tamoric_w = LibroAct.Range(colfilAct.Cells(19, 14), colfilAct.Cells(64, 23)).Width
                Dim imaCont As Integer
                imaCont = 0
                Dim bloqueF As Integer = 0
                Dim bloqueC As Integer = 0
                ' Each shape overwrites bloqueF and bloqueC, so the last shape's size sets the
                ' grid. imaCont counts only pictures with the listed names. Example: a 600×300
                ' block and a 200×150 shape give 3 rows by 2 columns, or 6 per page.
                For Each shp As Excel.Shape In hoja.Shapes
                    If shp.Type = MsoShapeType.msoPicture And (Left(shp.Name, 7) = "CAP-GD-" Or shp.Name = "GD" Or shp.Name = "TELRANOR" Or Left(shp.Name, 6) = "Imagen") Then
                        imaCont = imaCont + 1
                    End If
                    bloqueF = colfilAct.WorksheetFunction.RoundDown(tamoric_h / shp.Height, 0)
                    bloqueC = colfilAct.WorksheetFunction.RoundDown(tamoric_w / shp.Width, 0)
                Next
                Dim totImaBloq As Integer
                totImaBloq = bloqueC * bloqueF
                ' With no shapes the grid stays 0, and with no counted picture there is no image
                ' page: either way only the A:L quantity area is printed.
                If totImaBloq = 0 Or imaCont = 0 Then
                    hoja.PageSetup.PrintArea = hoja.Range("A1:" & fila_rango).Address
                Else
                    Dim pagImaDer As Integer
                    ' Image pages are rounded up. Example: 13 images at 6 per page need 3 pages,
                    ' which ends the image area at X193. The sheet has ten pages, so more end at X627.
                    pagImaDer = colfilAct.WorksheetFunction.RoundUp((imaCont / totImaBloq), 0)
                    Dim celda_rangoimg As String
                    Select Case pagImaDer
                        Case 1
                            celda_rangoimg = "X69"
                        Case 2
                            celda_rangoimg = "X131"
                        Case 3
                            celda_rangoimg = "X193"
                        Case 4
                            celda_rangoimg = "X255"
                        Case 5
                            celda_rangoimg = "X317"
                        Case 6
                            celda_rangoimg = "X379"
                        Case 7
                            celda_rangoimg = "X441"
                        Case 8
                            celda_rangoimg = "X503"
                        Case 9
                            celda_rangoimg = "X565"
                        Case Is >= 10
                            celda_rangoimg = "X627"
                    End Select
                    ' The two-part area prints quantities in A:L and images in M:X, each ending at
                    ' its own page row.
                    hoja.PageSetup.PrintArea = hoja.Range("A1:" & fila_rango & ",M1:" & celda_rangoimg).Address
                End If
                ' A failed export is skipped by On Error Resume Next, and the loop goes on to the
                ' next sheet.
                hoja.ExportAsFixedFormat(Type:=Excel.XlFixedFormatType.xlTypePDF, Filename:=destino, Quality:=Excel.XlFixedFormatQuality.xlQualityStandard, IncludeDocProperties:=True, IgnorePrintAreas:=False, OpenAfterPublish:=False)
                ' Clearing the print area keeps the sheet's normal printing free of this export's
                ' layout.
                hoja.PageSetup.PrintArea = ""
                num_pag = num_pag + 1
                ' Activating Resumen changes which sheet colfilAct.Cells refers to for the next
                ' sheet.
                colfilAct.Sheets("Resumen").Activate()
            End If
        Next
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Opens a workbook the user picks and saves it under a new name as .xlsm; cancelling at the
    ''' save step closes it unsaved.
    ''' </summary>
    Public Sub AbrirGenerador()
        DeOptimizeCode()
        Dim libro As Object
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        Dim FileXlsVacio As String
        FileXlsVacio = excelApp.GetOpenFilename(Title:="Seleccionar Formato Numero Generador Autorizado", _
                    filefilter:="Excel files (*.xls*), *.xls*")
        ' Cancelling the open dialog returns False, which names no existing file, so Dir returns
        ' "" and nothing is opened.
        If Dir(FileXlsVacio, vbNormal) = "" Then
        Else
            libro = colfilAct.Workbooks.Open(Filename:=FileXlsVacio)
            excelApp.DisplayAlerts = True
            Dim LibNue As String
            LibNue = (libro.Path) & "\"
            Dim strNewFilename As Object
            strNewFilename = excelApp.GetSaveAsFilename(InitialFileName:="NombreGenerador", _
                    filefilter:="Libro de Excel habilitado para macros(*.xlsm), *.xlsm", Title:="Grupo CYBETRA - Guadar Nuevo Generador como archivo nuevo.")
            ' GetSaveAsFilename returns the Boolean False on cancel, which reads as "FALSE" here.
            If UCase(Left(strNewFilename, 3)) = "FAL" Then
                GoTo Cancel
            Else
                ' A failing SaveAs also jumps to Cancel, so the opened workbook is closed without
                ' saving.
                On Error GoTo Cancel
                libro.SaveAs(CStr(strNewFilename), FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled)
            End If
            GoTo Fin
Cancel:
            MsgBox("Se ha cancelado la creación del nuevo Generador", vbInformation)
            libro.Close(SaveChanges:=False)
        End If
Fin:
        DeOptimizeCode()
    End Sub

    ''' <summary>
    ''' Opens the tracking workbook only if one of that name is not already open, then activates its
    ''' Generales sheet.
    ''' </summary>
    Public Sub CargarCtrlAvg()
        DeOptimizeCode()
        Dim libro As Object
        Dim wb As Excel.Workbook
        libro = excelApp.ActiveWorkbook
        Dim LibroAct As Object
        Dim colfilAct As Object
        LibroAct = libro.ActiveSheet
        colfilAct = libro.Application
        On Error Resume Next
        ' Workbooks.Item raises an error when no open workbook has that name; Resume Next skips it
        ' and wb stays Nothing.
        wb = colfilAct.Workbooks.Item("240628_ControlAvanceAUT7.xlsm")
        If Not wb Is Nothing Then
            Exit Sub
        Else
            colfilAct.Workbooks.Open(Filename:="C:\TORBEREL\240628_ControlAvanceAUT7.xlsm")
            colfilAct.Worksheets("Generales").Activate()
        End If

    End Sub


    ''' <summary>
    ''' Compares names ordinally and case-insensitively, so "resumen" matches "Resumen"; it returns
    ''' False when no sheet matches.
    ''' </summary>
    Function SheetExists(ByVal workbook As Excel.Workbook, ByVal sheetName As String) As Boolean
        Dim sheet As Excel.Worksheet
        SheetExists = False
        For Each sheet In workbook.Sheets
            If (sheet.Name).Equals(sheetName, StringComparison.OrdinalIgnoreCase) Then
                SheetExists = True
                Exit For
            End If
        Next
    End Function

End Module
