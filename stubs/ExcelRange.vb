' Stand-in for Excel's object model, continued from Excel.vb: Range, Shapes/Shape (the sheet's pictures), Names/Name,
' Hyperlinks, PageSetup, Tab and WorksheetFunction, over ClosedXML's cells, pictures and defined names.
Imports System.Reflection
Imports ClosedXML.Excel
Imports ClosedXML.Excel.Drawings
Imports VBOps = Microsoft.VisualBasic.CompilerServices.Operators

Namespace Microsoft.Office.Interop.Excel
    ''' <summary>Cells of one sheet: one or more rectangular areas {firstRow, firstCol, lastRow, lastCol}.</summary>
    Public Class Range
        Implements IEnumerable
        Friend Const MaxR As Integer = 1048576, MaxC As Integer = 16384
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Areas As List(Of Integer())
        Friend Unit As Integer ' what Count counts: 0 cells, 1 rows

        Friend Sub New(sheet As Worksheet, areas As IEnumerable(Of Integer()))
            Me.Sheet = sheet
            Me.Areas = areas.ToList()
        End Sub

        Friend Shared Function Area(a As IXLRangeAddress) As Integer()
            Return {a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber, a.LastAddress.RowNumber, a.LastAddress.ColumnNumber}
        End Function
        Friend Shared Function ColNum(c As Object) As Integer
            Return If(TypeOf c Is String AndAlso Not IsNumeric(c), XLHelper.GetColumnNumberFromLetter(CStr(c)), CInt(c))
        End Function
        Private ReadOnly Property A As Integer()
            Get
                Return Areas(0)
            End Get
        End Property
        Friend ReadOnly Property First As IXLCell
            Get
                Return Sheet.XS.Cell(A(0), A(1))
            End Get
        End Property
        Private Function CellList() As List(Of Range)
            Return Areas.SelectMany(Function(x) Enumerable.Range(x(0), x(2) - x(0) + 1).SelectMany(
                Function(r) Enumerable.Range(x(1), x(3) - x(1) + 1).Select(Function(c) Sheet.Rng(r, c, r, c)))).ToList()
        End Function

        ' Cell contents as Excel gives them: Nothing when empty, Double for numbers; formulas evaluated.
        Friend Shared Function Read(c As IXLCell) As Object
            Dim v As Object
            If c.HasFormula Then
                Try
                    v = c.Value
                Catch
                    v = c.CachedValue
                End Try
            Else
                v = c.Value
                If TypeOf v Is String AndAlso CStr(v) = "" Then Return Nothing
            End If
            If TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
            Return v
        End Function
        ' As Excel: Nothing or "" empties the cell, "=..." is a formula, other text is read like typed input.
        Friend Shared Sub Write(c As IXLCell, v As Object)
            If TypeOf v Is Range Then v = DirectCast(v, Range).Value
            Dim s = TryCast(v, String)
            If v Is Nothing OrElse s = "" AndAlso s IsNot Nothing Then
                c.Clear(XLClearOptions.Contents)
            ElseIf s IsNot Nothing AndAlso s.StartsWith("=") Then
                c.FormulaA1 = s.Substring(1)
            Else
                c.Value = v
                ' ClosedXML reads text such as ",3,2," as a date; Excel takes a date only with / - or :.
                If s IsNot Nothing AndAlso c.DataType = XLDataType.DateTime AndAlso s.IndexOfAny("/-:".ToCharArray()) < 0 Then c.SetValue(s)
            End If
        End Sub
        Friend Shared Function Blank(c As IXLCell) As Boolean
            Return Not c.HasFormula AndAlso Convert.ToString(c.Value) = ""
        End Function
        Friend Shared Function TextOf(c As IXLCell) As String
            Try
                Return c.GetFormattedString()
            Catch
                Return Convert.ToString(c.CachedValue)
            End Try
        End Function

        ''' <summary>The cell at (row, column) relative to this range; column may be a letter. One index: the n-th cell.</summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Dim r = CInt(RowIndex), c As Integer
                If ColumnIndex Is Nothing Then
                    Dim w = A(3) - A(1) + 1
                    c = (r - 1) Mod w + 1 : r = (r - 1) \ w + 1
                Else
                    c = ColNum(ColumnIndex)
                End If
                Return Sheet.Rng(A(0) + r - 1, A(1) + c - 1, A(0) + r - 1, A(1) + c - 1)
            End Get
            Set(value As Object)
                Write(DirectCast(Item(RowIndex, ColumnIndex), Range).First, value)
            End Set
        End Property

        ''' <summary>The first cell's value; setting writes every cell.</summary>
        Public Property Value(Optional RangeValueDataType As Object = Nothing) As Object
            Get
                ' Only the first cell's value comes back, even for a multi-cell range, unlike
                ' Excel, which returns a two-dimensional array for a range of several cells.
                Return Read(First)
            End Get
            Set(value As Object)
                ' The same value goes into every cell, and RangeValueDataType is ignored; Excel
                ' instead spreads a two-dimensional array across the cells.
                For Each c In CellList() : Write(c.First, value) : Next
            End Set
        End Property

        Public ReadOnly Property Text As Object
            Get
                Return TextOf(First)
            End Get
        End Property

        Public Property Formula As Object
            Get
                If First.HasFormula Then Return "=" & First.FormulaA1
                Return Convert.ToString(Read(First), Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(value As Object)
                For Each c In CellList() : Write(c.First, value) : Next
            End Set
        End Property

        ' A range compared with a value compares its value (Excel's default member).
        Public Shared Operator =(r As Range, v As Object) As Boolean
            Return VBOps.ConditionalCompareObjectEqual(r.Value, v, False)
        End Operator
        Public Shared Operator <>(r As Range, v As Object) As Boolean
            Return Not VBOps.ConditionalCompareObjectEqual(r.Value, v, False)
        End Operator

        Public ReadOnly Property Row As Integer
            Get
                Return A(0)
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return A(1)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return CInt(Areas.Sum(Function(x) CLng(x(2) - x(0) + 1) * If(Unit = 1, 1, x(3) - x(1) + 1)))
            End Get
        End Property
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Areas) With {.Unit = 1}
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, Areas)
            End Get
        End Property
        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, Areas.Select(Function(x) New Integer() {x(0), 1, x(2), MaxC})) With {.Unit = 1}
            End Get
        End Property

        ''' <summary>"$A$1", "$A$1:$L$69", "$A:$A", "$1:$5"; areas joined with ",".</summary>
        Public ReadOnly Property Address As String
            Get
                Dim col = Function(c As Integer) "$" & XLHelper.GetColumnLetterFromNumber(c)
                Return String.Join(",", Areas.Select(Function(x)
                    If x(0) = 1 AndAlso x(2) = MaxR Then Return col(x(1)) & ":" & col(x(3))
                    If x(1) = 1 AndAlso x(3) = MaxC Then Return "$" & x(0) & ":$" & x(2)
                    Dim s = col(x(1)) & "$" & x(0)
                    Return If(x(0) = x(2) AndAlso x(1) = x(3), s, s & ":" & col(x(3)) & "$" & x(2))
                End Function))
            End Get
        End Property

        Public ReadOnly Property Offset(Optional RowOffset As Object = Nothing, Optional ColumnOffset As Object = Nothing) As Range
            Get
                Dim n = Function(o As Object) If(o Is Nothing OrElse TypeOf o Is Missing, 0, CInt(o))
                Dim dr = n(RowOffset), dc = n(ColumnOffset)
                ' The shifted areas are not checked against the sheet's bounds, unlike Excel,
                ' which raises an error when the offset would leave the sheet.
                Return New Range(Sheet, Areas.Select(Function(x) New Integer() {x(0) + dr, x(1) + dc, x(2) + dr, x(3) + dc}))
            End Get
        End Property

        ''' <summary>Where Ctrl+arrow goes from the first cell: the edge of a filled block, or the next filled cell, or the sheet's edge.</summary>
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Dim dr = If(Direction = XlDirection.xlUp, -1, If(Direction = XlDirection.xlDown, 1, 0))
                Dim dc = If(Direction = XlDirection.xlToLeft, -1, If(Direction = XlDirection.xlToRight, 1, 0))
                Dim xs = Sheet.XS
                Dim lr = If(xs.LastRowUsed()?.RowNumber(), 0), lc = If(xs.LastColumnUsed()?.ColumnNumber(), 0)
                Dim filled = Function(rr As Integer, cc As Integer) rr <= lr AndAlso cc <= lc AndAlso Not Blank(xs.Cell(rr, cc))
                Dim inside = Function(rr As Integer, cc As Integer) rr >= 1 AndAlso rr <= MaxR AndAlso cc >= 1 AndAlso cc <= MaxC
                Dim r = A(0), c = A(1)
                If filled(r, c) AndAlso inside(r + dr, c + dc) AndAlso filled(r + dr, c + dc) Then
                    Do While inside(r + dr, c + dc) AndAlso filled(r + dr, c + dc) : r += dr : c += dc : Loop
                Else
                    ' Nothing past the used area is filled, so skip straight to its edge.
                    If dr < 0 AndAlso r > lr + 1 Then r = lr + 1
                    If dc < 0 AndAlso c > lc + 1 Then c = lc + 1
                    Do While inside(r + dr, c + dc)
                        r += dr : c += dc
                        If filled(r, c) Then Exit Do
                        If dr > 0 AndAlso r > lr Then r = MaxR : Exit Do
                        If dc > 0 AndAlso c > lc Then c = MaxC : Exit Do
                    Loop
                End If
                Return Sheet.Rng(r, c, r, c)
            End Get
        End Property

        ''' <summary>Selects the range (its sheet must be active); the first cell becomes the active cell.</summary>
        Public Sub [Select]()
            If Sheet.WB.Act IsNot Sheet Then Throw Application.Fail("El método Select de la clase Range falló")
            Sheet.Sel = Me
            Sheet.ActCell = Sheet.Rng(A(0), A(1), A(0), A(1))
        End Sub
        Public Sub Activate()
            [Select]()
        End Sub

        Public Sub ClearContents()
            For Each x In Areas : Sheet.XS.Range(x(0), x(1), x(2), x(3)).Clear(XLClearOptions.Contents) : Next
        End Sub

        ''' <summary>Deletes whole rows (an EntireRow range); other ranges shift the cells below up.</summary>
        Public Sub Delete()
            If Areas.All(Function(x) x(1) = 1 AndAlso x(3) = MaxC) Then
                For Each r In Areas.SelectMany(Function(x) Enumerable.Range(x(0), x(2) - x(0) + 1)).Distinct().OrderByDescending(Function(i) i)
                    Sheet.XS.Row(r).Delete()
                Next
            Else
                ' Cells below always shift up; Excel, when no Shift argument is given, picks the
                ' direction from the range's shape.
                For Each x In Areas : Sheet.XS.Range(x(0), x(1), x(2), x(3)).Delete(XLShiftDeletedCells.ShiftCellsUp) : Next
            End If
        End Sub

        Public Sub AutoFit()
            ' Only the row heights of each area's rows are fitted, even for a column range, where
            ' Excel would fit the column widths instead.
            For Each x In Areas : Sheet.XS.Rows(x(0), x(2)).AdjustToContents() : Next
        End Sub

        ''' <summary>The first cell (after After, wrapping round) whose displayed text equals (xlWhole) or contains What, any case; Nothing on a miss.</summary>
        Public Function Find(What As Object, Optional After As Object = Nothing, Optional LookIn As Object = Nothing, Optional LookAt As Object = Nothing) As Range
            ' LookIn is ignored and the displayed text is always searched, unlike Excel, where
            ' LookIn chooses between formulas, values and comments.
            Dim key = Convert.ToString(What)
            Dim whole = LookAt IsNot Nothing AndAlso CInt(LookAt) = XlLookAt.xlWhole
            Dim cells = CellList()
            Dim start = If(After Is Nothing, 0, Math.Max(0, cells.FindIndex(Function(x) x.A(0) = DirectCast(After, Range).A(0) AndAlso x.A(1) = DirectCast(After, Range).A(1))))
            For i = 1 To cells.Count
                Dim c = cells((start + i) Mod cells.Count)
                Dim t = TextOf(c.First)
                If If(whole, String.Equals(t, key, StringComparison.OrdinalIgnoreCase), t.IndexOf(key, StringComparison.OrdinalIgnoreCase) >= 0) Then Return c
            Next
            Return Nothing
        End Function

        ''' <summary>The blank cells inside the used area; raises when there is none, as Excel does.</summary>
        Public Function SpecialCells(Type As XlCellType) As Range
            ' Type is ignored and blank cells are always returned, unlike Excel, which selects
            ' cells by the requested kind, such as constants or formulas.
            Dim u = Sheet.XS.RangeUsed()
            Dim found As New List(Of Integer())
            If u IsNot Nothing Then
                Dim ua = Area(u.RangeAddress)
                For Each x In Areas
                    For r = Math.Max(x(0), ua(0)) To Math.Min(x(2), ua(2))
                        For c = Math.Max(x(1), ua(1)) To Math.Min(x(3), ua(3))
                            If Blank(Sheet.XS.Cell(r, c)) Then found.Add({r, c, r, c})
                        Next
                    Next
                Next
            End If
            If found.Count = 0 Then Throw Application.Fail("No se encontraron celdas.")
            Return New Range(Sheet, found)
        End Function

        ' Geometry in points, from the sheet's column widths and row heights.
        Public ReadOnly Property Left As Double
            Get
                Return Sheet.ColsPt(1, A(1) - 1)
            End Get
        End Property
        Public ReadOnly Property Top As Double
            Get
                Return Sheet.RowsPt(1, A(0) - 1)
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Sheet.ColsPt(A(1), A(3))
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Sheet.RowsPt(A(0), A(2))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return CellList().GetEnumerator()
        End Function
    End Class

    ''' <summary>The sheet's pictures.</summary>
    Public Class Shapes
        Implements IEnumerable
        Private ReadOnly Sheet As Worksheet
        Friend Sub New(sheet As Worksheet)
            Me.Sheet = sheet
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                ' Only pictures are counted and enumerated, unlike Excel, whose Shapes holds every
                ' drawing object on the sheet, such as charts, text boxes and other shapes.
                Return Sheet.XS.Pictures.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Sheet.XS.Pictures.ToList().Select(Function(p) New Shape(Sheet, p)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>A picture; position and size in points (ClosedXML keeps pixels, 1 pt = 4/3 px). Like Excel's pictures
    ''' it keeps its aspect ratio when Width or Height is set.</summary>
    Public Class Shape
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly P As IXLPicture
        Friend Sub New(sheet As Worksheet, p As IXLPicture)
            Me.Sheet = sheet : Me.P = p
        End Sub
        Friend Shared Function Px(pt As Double) As Integer
            Return CInt(Math.Round(pt / 0.75))
        End Function

        Public ReadOnly Property Type As Microsoft.Office.Core.MsoShapeType
            Get
                Return Microsoft.Office.Core.MsoShapeType.msoPicture
            End Get
        End Property

        Public Property Name As String
            Get
                Return P.Name
            End Get
            Set(value As String)
                ' Excel lets pictures share a name; ClosedXML's setter refuses that, its internal SetName does not.
                P.GetType().GetMethod("SetName", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(P, {value})
            End Set
        End Property

        Public Property Left As Double
            Get
                Return Sheet.ColsPt(1, P.TopLeftCell.Address.ColumnNumber - 1) + P.GetOffset(XLMarkerPosition.TopLeft).X * 0.75
            End Get
            Set(value As Double)
                P.MoveTo(Px(value), Px(Top))
            End Set
        End Property
        Public Property Top As Double
            Get
                Return Sheet.RowsPt(1, P.TopLeftCell.Address.RowNumber - 1) + P.GetOffset(XLMarkerPosition.TopLeft).Y * 0.75
            End Get
            Set(value As Double)
                P.MoveTo(Px(Left), Px(value))
            End Set
        End Property
        Public Property Width As Double
            Get
                Return P.Width * 0.75
            End Get
            Set(value As Double)
                P.MoveTo(Px(Left), Px(Top))
                If P.Width > 0 Then P.Height = CInt(Math.Round(P.Height * Px(value) / P.Width))
                P.Width = Px(value)
            End Set
        End Property
        Public Property Height As Double
            Get
                Return P.Height * 0.75
            End Get
            Set(value As Double)
                P.MoveTo(Px(Left), Px(Top))
                If P.Height > 0 Then P.Width = CInt(Math.Round(P.Width * Px(value) / P.Height))
                P.Height = Px(value)
            End Set
        End Property
    End Class

    Public Class Names
        Implements IEnumerable
        Private ReadOnly WB As Workbook
        Private ReadOnly Src As IXLNamedRanges
        Friend Sub New(wb As Workbook, src As IXLNamedRanges)
            Me.WB = wb : Me.Src = src
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Src.Select(Function(n) New Name(WB, n)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Name
        Private ReadOnly WB As Workbook
        Private ReadOnly N As IXLNamedRange
        Friend Sub New(wb As Workbook, n As IXLNamedRange)
            Me.WB = wb : Me.N = n
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return N.Name
            End Get
        End Property
        Public ReadOnly Property RefersToRange As Range
            Get
                Return WB.RangeOf(N)
            End Get
        End Property
    End Class

    Public Class Hyperlinks
        ''' <summary>Links the anchor cell to Address (a URL) or, when that is "", to SubAddress inside the workbook;
        ''' the cell shows TextToDisplay (or the target when it was empty).</summary>
        Public Function Add(Anchor As Object, Address As String, Optional SubAddress As Object = Nothing, Optional ScreenTip As Object = Nothing, Optional TextToDisplay As Object = Nothing) As Object
            Dim c = DirectCast(Anchor, Range).First
            Dim target = If(Address <> "", Address, CStr(SubAddress))
            Dim h = If(ScreenTip Is Nothing, New XLHyperlink(target), New XLHyperlink(target, CStr(ScreenTip)))
            c.Hyperlink = h
            If TextToDisplay IsNot Nothing Then
                Range.Write(c, TextToDisplay)
            ElseIf Range.Blank(c) Then
                Range.Write(c, target)
            End If
            ' The ClosedXML hyperlink object is returned, not an Excel Hyperlink, so Excel members
            ' such as Address or Delete are not available on it.
            Return h
        End Function
    End Class

    Public Class PageSetup
        Private ReadOnly XS As IXLWorksheet
        Friend Sub New(xs As IXLWorksheet)
            Me.XS = xs
        End Sub
        ''' <summary>The print area as an address ("$A$1:$L$69,$M$1:$X$69"); "" clears it.</summary>
        Public Property PrintArea As String
            Get
                Return String.Join(",", XS.PageSetup.PrintAreas.Select(Function(r) r.RangeAddress.ToStringFixed()))
            End Get
            Set(value As String)
                XS.PageSetup.PrintAreas.Clear()
                For Each p In If(value, "").Split(","c).Where(Function(s) s.Trim() <> "")
                    XS.PageSetup.PrintAreas.Add(p.Trim().Replace("$", ""))
                Next
            End Set
        End Property
    End Class

    Public Class Tab
        Private ReadOnly XS As IXLWorksheet
        Friend Sub New(xs As IXLWorksheet)
            Me.XS = xs
        End Sub
        ''' <summary>The tab colour as Excel's RGB number (R + G*256 + B*65536); False when it has none.</summary>
        Public Property Color As Object
            Get
                If XS.TabColor Is Nothing OrElse Not XS.TabColor.HasValue Then Return False
                Dim c = XS.TabColor.Color
                Return CInt(c.R) + c.G * 256 + c.B * 65536
            End Get
            Set(value As Object)
                Dim v = CInt(value)
                XS.TabColor = XLColor.FromArgb(v And 255, (v >> 8) And 255, (v >> 16) And 255)
            End Set
        End Property
    End Class

    Public Class WorksheetFunction
        ''' <summary>The number of non-empty cells in a range.</summary>
        Public Function CountA(Arg1 As Object) As Double
            Dim r = TryCast(Arg1, Range)
            If r Is Nothing Then Return If(Arg1 Is Nothing, 0, 1)
            Return r.Areas.Sum(Function(x) r.Sheet.XS.Range(x(0), x(1), x(2), x(3)).CellsUsed().Count(Function(c) Not Range.Blank(c)))
        End Function
        Public Function RoundDown(Arg1 As Double, Arg2 As Double) As Double
            Dim f = Math.Pow(10, Arg2)
            Return Math.Truncate(Arg1 * f) / f
        End Function
        Public Function RoundUp(Arg1 As Double, Arg2 As Double) As Double
            Dim f = Math.Pow(10, Arg2)
            Return Math.Sign(Arg1) * Math.Ceiling(Math.Abs(Arg1) * f) / f
        End Function
    End Class
End Namespace
