' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel) and Office's MsoShapeType: only the members
' the add-in calls (host-surface.md). Workbooks are real .xlsx/.xlsm files opened and saved through ClosedXML.
' This file: enums, Application, Workbooks, Workbook, Sheets, Worksheet, Window(s). Ranges and the rest: ExcelRange.vb.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel
Imports ClosedXML.Excel.Drawings

Namespace Microsoft.Office.Core
    Public Enum MsoShapeType
        msoPicture = 13
    End Enum
End Namespace

Namespace Microsoft.Office.Interop.Excel
    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
    End Enum
    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum
    Public Enum XlCellType
        xlCellTypeBlanks = 4
    End Enum
    Public Enum XlFindLookIn
        xlValues = -4163
    End Enum
    Public Enum XlLookAt
        xlWhole = 1
        xlPart = 2
    End Enum
    Public Enum XlFixedFormatType
        xlTypePDF = 0
    End Enum
    Public Enum XlFixedFormatQuality
        xlQualityStandard = 0
    End Enum
    Public Enum XlFileFormat
        xlOpenXMLWorkbookMacroEnabled = 52
    End Enum

    ''' <summary>The running Excel: create one, then open workbooks with Workbooks.Open / Workbooks.Add.</summary>
    Public Class Application
        Friend ReadOnly Books As New List(Of Workbook)
        Friend Active As Workbook
        Friend Made As Integer
        Private ReadOnly _workbooks As Workbooks
        Private ReadOnly _function As New WorksheetFunction

        Public Sub New()
            _workbooks = New Workbooks(Me)
        End Sub

        ''' <summary>The title of Excel's window (the host shows it), found by AppActivate.</summary>
        Public Property Caption As String = "Microsoft Excel"
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property EnableEvents As Boolean = True
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Active
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Active?.Act
            End Get
        End Property
        Private ReadOnly Property Sheet As Worksheet
            Get
                Return Active?.Act
            End Get
        End Property
        Public ReadOnly Property ActiveCell As Range
            Get
                Return Sheet?.ActCell
            End Get
        End Property
        Public ReadOnly Property Selection As Object
            Get
                Return Sheet?.Sel
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return Sheet.Cells
            End Get
        End Property
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return Sheet.Range(Cell1, Cell2)
            End Get
        End Property
        Public ReadOnly Property Columns(Optional Index As Object = Nothing) As Range
            Get
                If Index Is Nothing Then Return Sheet.Cells
                Dim c = Excel.Range.ColNum(Index)
                Return Sheet.Rng(1, c, Excel.Range.MaxR, c)
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Return Active.Sheets
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Active.Sheets
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return Active?.Windows(1)
            End Get
        End Property
        Public ReadOnly Property WorksheetFunction As WorksheetFunction
            Get
                Return _function
            End Get
        End Property

        ''' <summary>Shows an open-file dialog; the chosen path, or False on cancel.</summary>
        Public Function GetOpenFilename(Optional FileFilter As Object = Nothing, Optional Title As Object = Nothing) As Object
            Using d As New OpenFileDialog With {.Filter = WinFilter(FileFilter), .Title = CStr(If(Title, "Abrir")), .InitialDirectory = StartFolder()}
                Return If(d.ShowDialog() = DialogResult.OK, CObj(d.FileName), False)
            End Using
        End Function

        ''' <summary>Shows a save-as dialog (nothing is saved); the chosen path, or False on cancel.</summary>
        Public Function GetSaveAsFilename(Optional InitialFileName As Object = Nothing, Optional FileFilter As Object = Nothing, Optional Title As Object = Nothing) As Object
            Using d As New SaveFileDialog With {.Filter = WinFilter(FileFilter), .Title = CStr(If(Title, "Guardar como")), .FileName = CStr(If(InitialFileName, "")), .OverwritePrompt = False, .InitialDirectory = StartFolder()}
                Return If(d.ShowDialog() = DialogResult.OK, CObj(d.FileName), False)
            End Using
        End Function

        ' Both dialogs open in the active workbook's folder, as Excel's open in its current one; Mono's would
        ' open in the folder any program last used (~/.mono/mwf_config).
        Private Function StartFolder() As String
            Return If(Active?.Path, "")
        End Function

        ' Excel's "Description, *.ext, Description2, *.ext2" becomes WinForms' "Description|*.ext|...".
        Private Shared Function WinFilter(f As Object) As String
            If f Is Nothing Then Return "Todos los archivos (*.*)|*.*"
            Dim p = CStr(f).Split(","c).Select(Function(s) s.Trim()).ToArray()
            Return String.Join("|", p.Take(p.Length \ 2 * 2))
        End Function

        ''' <summary>A path the add-in builds Windows-style: "\" is read as "/", and "X:\a\b" as
        ''' $SELVIMEX_DRIVE_ROOT/X/a/b (the temp folder when that setting is unset).</summary>
        Friend Shared Function LocalPath(p As String) As String
            p = p.Replace("\"c, "/"c)
            If p.Length >= 2 AndAlso p(1) = ":"c AndAlso Char.IsLetter(p(0)) Then
                Dim root = Environment.GetEnvironmentVariable("SELVIMEX_DRIVE_ROOT")
                If String.IsNullOrEmpty(root) Then root = System.IO.Path.GetTempPath()
                p = System.IO.Path.Combine(root, Char.ToUpperInvariant(p(0)).ToString(), p.Substring(2).TrimStart("/"c))
            End If
            Return System.IO.Path.GetFullPath(p)
        End Function

        Friend Shared Function Fail(msg As String, Optional hr As Integer = &H800A03EC) As COMException
            Return New COMException(msg, hr)
        End Function
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        ''' <summary>An open workbook by file name (any case) or 1-based position; raises when none.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                Dim wb = If(TypeOf Index Is String,
                    App.Books.FirstOrDefault(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)),
                    App.Books.ElementAtOrDefault(CInt(Index) - 1))
                If wb Is Nothing Then Throw Application.Fail("Subíndice fuera del intervalo", &H8002000B)
                Return wb
            End Get
        End Property

        ''' <summary>Opens a workbook file (or returns it when already open) and makes it active.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim f = Application.LocalPath(Filename)
            Dim wb = App.Books.FirstOrDefault(Function(b) b.File = f)
            If wb Is Nothing Then
                If App.Books.Any(Function(b) String.Equals(b.Name, Path.GetFileName(f), StringComparison.OrdinalIgnoreCase)) Then
                    Throw Application.Fail("Ya hay un libro abierto con el nombre " & Path.GetFileName(f))
                End If
                wb = New Workbook(App, New XLWorkbook(f), f) With {.RO = [ReadOnly] IsNot Nothing AndAlso CBool([ReadOnly])}
                wb.ReadPrintAreas()
                App.Books.Add(wb)
            End If
            wb.Activate()
            Return wb
        End Function

        ''' <summary>A new, unsaved workbook with one sheet "Hoja1", made active.</summary>
        Public Function Add() As Workbook
            Dim xl As New XLWorkbook()
            xl.Worksheets.Add("Hoja1")
            App.Made += 1
            Dim wb As New Workbook(App, xl, Nothing) With {.Untitled = "Libro" & App.Made}
            App.Books.Add(wb)
            wb.Activate()
            Return wb
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return App.Books.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly XL As XLWorkbook
        Friend File As String
        Friend Untitled As String
        Friend RO As Boolean
        Friend Act As Worksheet
        Private ReadOnly Wrapped As New Dictionary(Of IXLWorksheet, Worksheet)
        Private ReadOnly _sheets As Sheets
        Private ReadOnly _windows As Windows

        Friend Sub New(app As Application, xl As XLWorkbook, file As String)
            Me.App = app : Me.XL = xl : Me.File = file
            _sheets = New Sheets(Me)
            _windows = New Windows(New Window(Me))
            Dim all = xl.Worksheets.OrderBy(Function(w) w.Position).ToList()
            Act = Wrap(If(all.FirstOrDefault(Function(w) w.TabActive AndAlso w.Visibility = XLWorksheetVisibility.Visible),
                          all.FirstOrDefault(Function(w) w.Visibility = XLWorksheetVisibility.Visible)))
        End Sub

        ''' <summary>One wrapper per sheet, so a sheet object the add-in holds stays the same.</summary>
        Friend Function Wrap(xs As IXLWorksheet) As Worksheet
            If xs Is Nothing Then Return Nothing
            If Not Wrapped.ContainsKey(xs) Then Wrapped(xs) = New Worksheet(Me, xs)
            Return Wrapped(xs)
        End Function

        Friend Function Has(sheetName As String, Optional other As IXLWorksheet = Nothing) As Boolean
            Return XL.Worksheets.Any(Function(w) w IsNot other AndAlso String.Equals(w.Name, sheetName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The cells a defined name refers to.</summary>
        Friend Function RangeOf(n As IXLNamedRange) As Range
            Dim rs = n.Ranges.ToList()
            If rs.Count = 0 Then Throw Application.Fail("El nombre " & n.Name & " no se refiere a un rango")
            Return New Range(Wrap(rs(0).Worksheet), rs.Select(Function(r) Excel.Range.Area(r.RangeAddress)))
        End Function

        ' ClosedXML 0.95 loads a print area of several areas as one empty entry, so they are read again from the file.
        Friend Sub ReadPrintAreas()
            Using doc = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(File, False)
                Dim book = doc.WorkbookPart.Workbook
                If book.DefinedNames Is Nothing Then Return
                Dim tabs = book.Sheets.Elements(Of DocumentFormat.OpenXml.Spreadsheet.Sheet)().ToList()
                For Each dn In book.DefinedNames.Elements(Of DocumentFormat.OpenXml.Spreadsheet.DefinedName)()
                    If dn.Name.Value <> "_xlnm.Print_Area" OrElse dn.LocalSheetId Is Nothing Then Continue For
                    Dim pa = XL.Worksheet(tabs(CInt(dn.LocalSheetId.Value)).Name.Value).PageSetup.PrintAreas
                    pa.Clear()
                    For Each part In dn.Text.Split(","c) : pa.Add(part.Substring(part.LastIndexOf("!"c) + 1).Replace("$", "")) : Next
                Next
            End Using
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return If(File Is Nothing, Untitled, System.IO.Path.GetFileName(File))
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return If(File Is Nothing, "", System.IO.Path.GetDirectoryName(File))
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Return _sheets
            End Get
        End Property
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _sheets
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Act
            End Get
        End Property
        Public ReadOnly Property Names As Names
            Get
                Return New Names(Me, XL.NamedRanges)
            End Get
        End Property
        Public ReadOnly Property Windows As Windows
            Get
                Return _windows
            End Get
        End Property

        Public Sub Activate()
            App.Active = Me
        End Sub

        ''' <summary>Writes the workbook to a new file (Windows paths mapped), which it then is.</summary>
        Public Sub SaveAs(Filename As Object, Optional FileFormat As Object = Nothing)
            Dim f = Excel.Application.LocalPath(CStr(Filename))
            If System.IO.Path.GetExtension(f) = "" Then f &= If(FileFormat IsNot Nothing AndAlso CInt(FileFormat) = XlFileFormat.xlOpenXMLWorkbookMacroEnabled, ".xlsm", ".xlsx")
            Write(f)
            File = f : RO = False
        End Sub

        Public Sub Save()
            If File Is Nothing OrElse RO Then Throw Excel.Application.Fail("El libro " & Name & " no se puede guardar en su sitio")
            Write(File)
        End Sub

        Private Sub Write(f As String)
            For Each w In XL.Worksheets
                w.TabActive = w Is Act?.XS
                w.TabSelected = w.TabActive
            Next
            XL.SaveAs(f)
        End Sub

        ''' <summary>Closes the workbook, saving it only when SaveChanges is True.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            App.Books.Remove(Me)
            If App.Active Is Me Then App.Active = App.Books.LastOrDefault()
            XL.Dispose()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly WB As Workbook

        Friend Sub New(wb As Workbook)
            Me.WB = wb
        End Sub

        ''' <summary>A sheet by name (any case) or 1-based index; raises when there is none.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim xs As IXLWorksheet = Nothing
                If TypeOf Index Is String Then
                    xs = WB.XL.Worksheets.FirstOrDefault(Function(w) String.Equals(w.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                ElseIf CInt(Index) >= 1 AndAlso CInt(Index) <= Count Then
                    xs = WB.XL.Worksheet(CInt(Index))
                End If
                If xs Is Nothing Then Throw Application.Fail("Subíndice fuera del intervalo", &H8002000B)
                Return WB.Wrap(xs)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return WB.XL.Worksheets.Count
            End Get
        End Property

        ''' <summary>Adds a sheet "HojaN" before/after the given one (default: before the active one) and activates it.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing) As Object
            Dim pos = If(Before IsNot Nothing, DirectCast(Before, Worksheet).Index, If(After IsNot Nothing, DirectCast(After, Worksheet).Index + 1, WB.Act.Index))
            Dim n = Count + 1
            Do While WB.Has("Hoja" & n) : n += 1 : Loop
            Dim ws = WB.Wrap(WB.XL.Worksheets.Add("Hoja" & n, pos))
            ws.Activate()
            Return ws
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return WB.XL.Worksheets.OrderBy(Function(w) w.Position).Select(Function(w) WB.Wrap(w)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly WB As Workbook
        Friend ReadOnly XS As IXLWorksheet
        Friend Sel, ActCell As Range

        Friend Sub New(wb As Workbook, xs As IXLWorksheet)
            Me.WB = wb : Me.XS = xs
            Sel = Rng(1, 1, 1, 1) : ActCell = Sel
        End Sub

        Friend Function Rng(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As Range
            Return New Range(Me, {New Integer() {r1, c1, r2, c2}})
        End Function

        Public Property Name As String
            Get
                Return XS.Name
            End Get
            Set(value As String)
                If WB.Has(value, XS) Then Throw Application.Fail("El nombre " & value & " ya está en uso. Pruebe con otro.")
                XS.Name = value
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return XS.Position
            End Get
        End Property

        ''' <summary>-1 visible, 0 hidden, 2 very hidden (so "= True" matches only visible); set with True/False.</summary>
        Public Property Visible As Object
            Get
                Return If(XS.Visibility = XLWorksheetVisibility.Visible, -1, If(XS.Visibility = XLWorksheetVisibility.Hidden, 0, 2))
            End Get
            Set(value As Object)
                Dim v = CInt(value)
                If v = -1 OrElse v = 1 Then XS.Visibility = XLWorksheetVisibility.Visible : Return
                Dim others = WB.XL.Worksheets.Where(Function(w) w IsNot XS AndAlso w.Visibility = XLWorksheetVisibility.Visible).OrderBy(Function(w) w.Position).ToList()
                If others.Count = 0 Then Throw Application.Fail("No se puede asignar la propiedad Visible de la clase Worksheet")
                XS.Visibility = If(v = 2, XLWorksheetVisibility.VeryHidden, XLWorksheetVisibility.Hidden)
                ' Hiding the active sheet activates the next visible one, as Excel does.
                If WB.Act Is Me Then WB.Act = WB.Wrap(If(others.FirstOrDefault(Function(w) w.Position > Index), others.Last()))
            End Set
        End Property

        Public Sub [Select](Optional Replace As Object = Nothing)
            ' Replace is ignored here, whereas in Excel passing False adds the sheet to the
            ' current selection instead of replacing it.
            Activate()
        End Sub

        ''' <summary>Makes this the workbook's active sheet; a hidden sheet raises, as in Excel.</summary>
        Public Sub Activate()
            If XS.Visibility <> XLWorksheetVisibility.Visible Then Throw Application.Fail("El método Activate de la clase Worksheet falló")
            WB.Act = Me
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return WB.App
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return Rng(1, 1, Excel.Range.MaxR, Excel.Range.MaxC)
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, Cells.Areas) With {.Unit = 1}
            End Get
        End Property
        Public ReadOnly Property UsedRange As Range
            Get
                Dim u = XS.RangeUsed()
                Return If(u Is Nothing, Rng(1, 1, 1, 1), New Range(Me, {Excel.Range.Area(u.RangeAddress)}))
            End Get
        End Property

        ''' <summary>Range("A1"), ("A1:B2"), ("A:A"), ("1:5"), ("A1:L69,M1:X69"), a defined name, or Range(cell1, cell2).</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a = If(TypeOf Cell1 Is Range, DirectCast(Cell1, Range), Parse(CStr(Cell1)))
                If Cell2 Is Nothing Then Return a
                Dim b = If(TypeOf Cell2 Is Range, DirectCast(Cell2, Range), Parse(CStr(Cell2)))
                Dim x = a.Areas(0), y = b.Areas(0)
                Return Rng(Math.Min(x(0), y(0)), Math.Min(x(1), y(1)), Math.Max(x(2), y(2)), Math.Max(x(3), y(3)))
            End Get
        End Property

        Private Shared ReadOnly RefRx As New Text.RegularExpressions.Regex(
            "^\$?([A-Z]{1,3})\$?(\d+)(?::\$?([A-Z]{1,3})\$?(\d+))?$|^\$?([A-Z]{1,3}):\$?([A-Z]{1,3})$|^\$?(\d+):\$?(\d+)$",
            Text.RegularExpressions.RegexOptions.IgnoreCase)

        Private Function Parse(s As String) As Range
            Dim areas As New List(Of Integer())
            Dim target = Me
            For Each part In s.Split(","c)
                Dim m = RefRx.Match(part.Trim())
                Dim g = Function(i As Integer) m.Groups(i).Value
                If Not m.Success Then
                    ' A defined name: this sheet's names first, then the workbook's, in any case.
                    Dim n = XS.NamedRanges.Concat(WB.XL.NamedRanges).FirstOrDefault(Function(x) String.Equals(x.Name, part.Trim(), StringComparison.OrdinalIgnoreCase))
                    If n Is Nothing Then Throw Application.Fail("Error en el método Range de la clase Worksheet: " & part)
                    Dim r = WB.RangeOf(n)
                    target = r.Sheet
                    areas.AddRange(r.Areas)
                    Continue For
                End If
                Dim a As Integer()
                If g(1) <> "" Then
                    a = {CInt(g(2)), Excel.Range.ColNum(g(1)), CInt(If(g(4) = "", g(2), g(4))), Excel.Range.ColNum(If(g(3) = "", g(1), g(3)))}
                ElseIf g(5) <> "" Then
                    a = {1, Excel.Range.ColNum(g(5)), Excel.Range.MaxR, Excel.Range.ColNum(g(6))}
                Else
                    a = {CInt(g(7)), 1, CInt(g(8)), Excel.Range.MaxC}
                End If
                areas.Add({Math.Min(a(0), a(2)), Math.Min(a(1), a(3)), Math.Max(a(0), a(2)), Math.Max(a(1), a(3))})
            Next
            Return New Range(target, areas)
        End Function

        Public ReadOnly Property Names As Names
            Get
                Return New Names(WB, XS.NamedRanges)
            End Get
        End Property
        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks()
            End Get
        End Property
        Public ReadOnly Property Tab As Tab
            Get
                Return New Tab(XS)
            End Get
        End Property
        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return New PageSetup(XS)
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        ''' <summary>Copies the sheet next to another as "Name (2)"; the copy becomes active.</summary>
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim pos = If(Before IsNot Nothing, DirectCast(Before, Worksheet).Index, DirectCast(After, Worksheet).Index + 1)
            Dim n = 2
            Do While WB.Has(Name & " (" & n & ")") : n += 1 : Loop
            Dim c = WB.Wrap(XS.CopyTo(Name & " (" & n & ")", pos))
            If c.XS.Visibility = XLWorksheetVisibility.Visible Then c.Activate()
        End Sub

        ''' <summary>Adds the clipboard's picture as a new picture shape at the active cell.</summary>
        Public Sub Paste()
            Dim img = If(Clipboard.GetImage(), OwnClipboardImage())
            If img Is Nothing Then Throw Application.Fail("El método Paste de la clase Worksheet falló")
            Dim ms As New MemoryStream()
            img.Save(ms, Imaging.ImageFormat.Png)
            ms.Position = 0
            Dim n = XS.Pictures.Count + 1
            Do While XS.Pictures.Contains("Imagen " & n) : n += 1 : Loop
            XS.Pictures.Add(ms, XLPictureFormat.Png, "Imagen " & n).MoveTo(Shape.Px(ActCell.Left), Shape.Px(ActCell.Top))
        End Sub

        ' Mono's X11 clipboard cannot hand a picture back to the process that put it there; its store still holds it.
        Private Shared Function OwnClipboardImage() As Drawing.Image
            Dim x11 = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
            Dim data = x11?.GetField("Clipboard", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Static)?.GetValue(Nothing)
            Return TryCast(data?.GetType().GetMethod("GetImage")?.Invoke(data, Nothing), Drawing.Image)
        End Function

        ''' <summary>Writes a plain PDF listing the texts of the print area's cells (all areas; the used range without one).</summary>
        Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Optional Filename As Object = Nothing, Optional Quality As Object = Nothing,
                                       Optional IncludeDocProperties As Object = Nothing, Optional IgnorePrintAreas As Object = Nothing,
                                       Optional OpenAfterPublish As Object = Nothing)
            Dim area = PageSetup.PrintArea
            Dim src = If(area = "" OrElse (IgnorePrintAreas IsNot Nothing AndAlso CBool(IgnorePrintAreas)), UsedRange, Range(area))
            Dim lines As New List(Of String)
            For Each a In src.Areas
                For Each row In XS.Range(a(0), a(1), a(2), a(3)).CellsUsed().GroupBy(Function(c) c.Address.RowNumber).OrderBy(Function(g) g.Key)
                    Dim t = String.Join("  ", row.OrderBy(Function(c) c.Address.ColumnNumber).Select(Function(c) Excel.Range.TextOf(c)).Where(Function(x) x <> ""))
                    If t <> "" Then lines.Add(t)
                Next
            Next
            WritePdf(Excel.Application.LocalPath(CStr(Filename)), lines)
        End Sub

        Private Shared Sub WritePdf(file As String, lines As List(Of String))
            Dim enc = Text.Encoding.GetEncoding(28591)
            Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", "",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"}
            Dim kids As New List(Of String)
            For p = 0 To Math.Max(0, (lines.Count - 1) \ 60)
                Dim sb As New Text.StringBuilder("BT /F1 9 Tf 12 TL 36 770 Td")
                For Each l In lines.Skip(p * 60).Take(60)
                    sb.Append(" (" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")
                Next
                sb.Append(" ET")
                objs.Add("<< /Length " & enc.GetByteCount(sb.ToString()) & " >>" & vbLf & "stream" & vbLf & sb.ToString() & vbLf & "endstream")
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Resources << /Font << /F1 3 0 R >> >> /Contents " & objs.Count & " 0 R >>")
                kids.Add(objs.Count & " 0 R")
            Next
            objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & kids.Count & " >>"
            Using ms As New MemoryStream()
                Dim put = Sub(s As String) ms.Write(enc.GetBytes(s), 0, enc.GetByteCount(s))
                put("%PDF-1.4" & vbLf)
                Dim offsets As New List(Of Long)
                For i = 0 To objs.Count - 1
                    offsets.Add(ms.Position)
                    put((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
                Next
                Dim xref = ms.Position
                put("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o In offsets : put(o.ToString("0000000000") & " 00000 n " & vbLf) : Next
                put("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                System.IO.File.WriteAllBytes(file, ms.ToArray())
            End Using
        End Sub

        ' Cell geometry in points: a column of w characters is w*7+5 pixels, a pixel 0.75 pt; row heights are in points.
        Friend Function ColsPt(c1 As Integer, c2 As Integer) As Double
            Dim s = 0.0
            For c = c1 To c2
                Dim col = XS.Column(c)
                If Not col.IsHidden Then s += Math.Round(col.Width * 7 + 5) * 0.75
            Next
            Return s
        End Function
        Friend Function RowsPt(r1 As Integer, r2 As Integer) As Double
            Dim s = 0.0
            For r = r1 To r2
                Dim row = XS.Row(r)
                If Not row.IsHidden Then s += row.Height
            Next
            Return s
        End Function
    End Class

    Public Class Windows
        Private ReadOnly W As Window
        Friend Sub New(w As Window)
            Me.W = w
        End Sub
        Default Public ReadOnly Property Item(Index As Object) As Window
            Get
                ' Excel can hold several windows for one workbook; this stub keeps exactly one and
                ' accepts only index 1.
                If CInt(Index) <> 1 Then Throw Application.Fail("Subíndice fuera del intervalo", &H8002000B)
                Return W
            End Get
        End Property
    End Class

    ''' <summary>The workbook's window: Visible, and Zoom of the active sheet (10 to 400, as Excel takes).</summary>
    Public Class Window
        Private ReadOnly WB As Workbook
        Friend Sub New(wb As Workbook)
            Me.WB = wb
        End Sub
        Public Property Visible As Boolean = True
        Public Property Zoom As Object
            Get
                Return WB.Act.XS.SheetView.ZoomScale
            End Get
            Set(value As Object)
                If CInt(value) < 10 Or CInt(value) > 400 Then Throw Application.Fail("No se puede asignar la propiedad Zoom de la clase Window")
                WB.Act.XS.SheetView.ZoomScale = CInt(value)
            End Set
        End Property
    End Class
End Namespace
