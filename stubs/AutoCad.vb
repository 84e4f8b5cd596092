' Stand-in for AutoCAD's COM automation (ProgId "AutoCAD.Application"), which the add-in reaches only
' late-bound: application, document, layers, the AcCmColor object, utility picks, model space, entities
' and selection sets. It holds a drawing read from a plain-text file; picks come from a plain-text script.
'
' Drawing file (SELVIMEX_ACAD_DRAWING): one entity per line, fields separated by ';', '#' starts a comment
' line, blank lines are skipped. Points are "x,y" (an optional ",z" is ignored), invariant culture.
'   polyline;LAYER;x1,y1;x2,y2;...[;closed]     circle;LAYER;cx,cy;radius
'   hatch;LAYER;x1,y1;x2,y2;...                 block;LAYER;x,y;blockname
'   mtext;LAYER;x,y;height;text                 line;LAYER;x1,y1;x2,y2
' Entity N is the Nth entity line (1-based); entities the add-in creates (AddMText, Copy, ...) take the next
' numbers. Layers named by entities are created white (255,255,255); layer "0" always exists and is active.
'
' Pick script (SELVIMEX_ACAD_PICKS): one step per line, '#' comments and blank lines skipped. Every prompt
' takes the next step; a step of another kind, "cancel" (Esc) or the end of the script makes the prompt
' raise a COMException, as AutoCAD does on Enter/Esc. Words are separated by spaces; points hold none.
'   point x,y          answers Utility.GetPoint
'   entity N x,y       answers Utility.GetEntity: entity N picked at x,y (a hidden or missing N raises)
'   select N,N,...     answers SelectionSet.SelectOnScreen ("select" alone selects nothing; hidden skipped)
'   cancel
'
' Output: after every change the drawing is written to <drawing file>.out, one entity a line:
'   N;kind;LAYER;r,g,b;visible|hidden;<the kind's fields as in the drawing file>
' (r,g,b is the layer's colour: entities are ByLayer). The window titled with Caption shows the same lines.
' Run: AcadApplication.Start(drawing, picks) or StartFromSettings(); AcadApplication.Stop() ends it.
Imports System.Collections
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Interop.Common

Namespace Autodesk.AutoCAD.Interop

    Public Class AcadApplication
        Private Shared current As AcadApplication
        Private win As Form, box As TextBox

        ''' <summary>Loads the drawing and the pick script, registers as the running "AutoCAD.Application"
        ''' and shows its window. A stand-in already running is stopped first.</summary>
        Public Shared Function Start(drawingFile As String, pickScript As String) As AcadApplication
            [Stop]()
            Dim picks = If(String.IsNullOrEmpty(pickScript), New String() {}, File.ReadAllLines(pickScript))
            Dim app As New AcadApplication(drawingFile, picks)
            app.box = New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill,
                .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font(FontFamily.GenericMonospace, 9)}
            app.win = New Form With {.Text = app.Caption, .Width = 640, .Height = 400}
            app.win.Controls.Add(app.box)
            app.win.Show()
            current = app
            selvimex.Marshal.RegisterActiveObject("AutoCAD.Application", app)
            app.ActiveDocument.Changed()
            Return app
        End Function

        ''' <summary>Start with the files named by SELVIMEX_ACAD_DRAWING / SELVIMEX_ACAD_PICKS; Nothing when
        ''' no drawing is set.</summary>
        Public Shared Function StartFromSettings() As AcadApplication
            Dim dwg = Environment.GetEnvironmentVariable("SELVIMEX_ACAD_DRAWING")
            If String.IsNullOrEmpty(dwg) Then Return Nothing
            Return Start(dwg, Environment.GetEnvironmentVariable("SELVIMEX_ACAD_PICKS"))
        End Function

        ''' <summary>Unregisters the running stand-in and closes its window.</summary>
        Public Shared Sub [Stop]()
            If current Is Nothing Then Return
            selvimex.Marshal.RegisterActiveObject("AutoCAD.Application", Nothing)
            Dim w = current.win
            current = Nothing
            OnWindow(w, Sub() w.Close())
        End Sub

        Private Shared Sub OnWindow(w As Form, act As Action)
            If w Is Nothing OrElse w.IsDisposed Then Return
            If w.InvokeRequired Then w.BeginInvoke(act) Else act()
        End Sub

        Private Sub New(drawingFile As String, picks As String())
            ActiveDocument = New AcadDocument(Me, drawingFile, picks)
            Caption = "Autodesk AutoCAD 2022 - [" & ActiveDocument.Name & "]"
        End Sub

        Public ReadOnly Property ActiveDocument As AcadDocument
        Public ReadOnly Property Caption As String
        Public ReadOnly Property Version As String = "24.1s (LMS Tech)"
        Public ReadOnly Property Preferences As New AcadPreferences
        Public Property Visible As Boolean = True
        ''' <summary>1 normal, 2 minimized, 3 maximized (AcWindowState); kept, the window stays as it is.</summary>
        Public Property WindowState As Integer = 1

        ''' <summary>Only the colour object is served, under the ProgId of this version ("AutoCAD.AcCmColor.24").</summary>
        Public Function GetInterfaceObject(ProgID As String) As Object
            If String.Equals(ProgID, "AutoCAD.AcCmColor." & Left(Version, 2), StringComparison.OrdinalIgnoreCase) Then Return New AcadAcCmColor
            Throw New COMException("Problem in loading application", &H800401F3)
        End Function

        Friend Sub ShowText(text As String)
            OnWindow(win, Sub() box.Text = text)
        End Sub
    End Class

    Public Class AcadPreferences
        Public ReadOnly Property User As New Object
    End Class

    Public Class AcadLayout
        Public ReadOnly Property Name As String = "Model"
    End Class

    Public Class AcadDocument
        Private ReadOnly outFile As String
        Private loading As Boolean

        Friend Sub New(app As AcadApplication, drawingFile As String, picks As String())
            Me.Application = app
            Name = System.IO.Path.GetFileName(drawingFile)
            Path = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(drawingFile))
            outFile = drawingFile & ".out"
            Layers = New AcadLayers(Me)
            ModelSpace = New AcadModelSpace(Me)
            Utility = New AcadUtility(Me, picks)
            loading = True
            ActiveLayer = Layers.Add("0")
            For Each raw In File.ReadAllLines(drawingFile)
                Dim ln = raw.Trim()
                If ln = "" OrElse ln.StartsWith("#") Then Continue For
                Dim f = ln.Split(";"c)
                If f.Length < 3 Then Throw New FormatException("Drawing line: " & ln)
                Layers.Add(f(1).Trim())
                ModelSpace.Append(AcadEntity.Parse(f, Me))
            Next
            loading = False
        End Sub

        Public ReadOnly Property Application As AcadApplication
        Public ReadOnly Property Name As String
        Public ReadOnly Property Path As String
        Public ReadOnly Property ActiveLayout As New AcadLayout
        Public ReadOnly Property Layers As AcadLayers
        Public ReadOnly Property ModelSpace As AcadModelSpace
        Public ReadOnly Property Utility As AcadUtility
        Public ReadOnly Property SelectionSets As New AcadSelectionSets(Me)
        Public Property ActiveLayer As AcadLayer

        ''' <summary>Writes the drawing to the .out file and shows it in the window.</summary>
        Friend Sub Changed()
            If loading Then Return
            Dim lines = ModelSpace.Items.Select(Function(e) e.OutLine()).ToArray()
            File.WriteAllLines(outFile, lines)
            Application.ShowText(String.Join(Environment.NewLine, lines))
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Interop.Common

    Friend Module Acad
        Friend Function Invalid(what As String) As Exception
            Return New COMException("Invalid argument " & what, &H80070057)
        End Function
        Friend Function Cancelled(prompt As Object) As Exception
            Return New COMException("Input cancelled (" & prompt?.ToString() & ")", &H80020009)
        End Function
        Friend Function Num(s As String) As Double
            Return Double.Parse(s, CultureInfo.InvariantCulture)
        End Function
        Friend Function Pt(s As String) As Double()
            Dim p = s.Split(","c)
            Return {Num(p(0)), Num(p(1))}
        End Function
        Friend Function Fmt(d As Double) As String
            Return d.ToString("R", CultureInfo.InvariantCulture)
        End Function
        Friend Function Fmt(p As Double()) As String
            Return Fmt(p(0)) & "," & Fmt(p(1))
        End Function
        ''' <summary>A point or coordinate list passed as a Double() or any array of numbers.</summary>
        Friend Function Doubles(v As Object) As Double()
            If TypeOf v IsNot Array Then Throw Invalid("point")
            Return CType(v, Array).Cast(Of Object)().Select(Function(o) CDbl(o)).ToArray()
        End Function
    End Module

    Public Class AcadAcCmColor
        Public ReadOnly Property Red As Integer
        Public ReadOnly Property Green As Integer
        Public ReadOnly Property Blue As Integer
        Public Sub SetRGB(Red As Integer, Green As Integer, Blue As Integer)
            For Each c In {Red, Green, Blue}
                If c < 0 OrElse c > 255 Then Throw Acad.Invalid("colour")
            Next
            _Red = Red : _Green = Green : _Blue = Blue
        End Sub
    End Class

    Public Class AcadLayers
        Private ReadOnly doc As Interop.AcadDocument
        Private ReadOnly byName As New Dictionary(Of String, AcadLayer)(StringComparer.OrdinalIgnoreCase)
        Friend Sub New(d As Interop.AcadDocument)
            doc = d
        End Sub
        ''' <summary>Returns the existing layer of that name (names ignore case), or a new white one.</summary>
        Public Function Add(Name As String) As AcadLayer
            If String.IsNullOrEmpty(Name) OrElse Name.IndexOfAny("<>/\"":;?*|=`".ToCharArray()) >= 0 Then Throw Acad.Invalid("layer name " & Name)
            If Not byName.ContainsKey(Name) Then byName(Name) = New AcadLayer(doc, Name) : doc.Changed()
            Return byName(Name)
        End Function
        Public Function Item(Name As String) As AcadLayer
            If Not byName.ContainsKey(Name) Then Throw New COMException("Key not found", &H80020009)
            Return byName(Name)
        End Function
    End Class

    Public Class AcadLayer
        Private ReadOnly doc As Interop.AcadDocument
        Friend R As Integer = 255, G As Integer = 255, B As Integer = 255
        Friend Sub New(d As Interop.AcadDocument, n As String)
            doc = d : Name = n
        End Sub
        Public ReadOnly Property Name As String
        Public Property Lineweight As Integer = -3
        ''' <summary>The colour's value is kept: later changes to the colour object do not reach the layer.</summary>
        Public Property TrueColor As AcadAcCmColor
            Get
                Dim c As New AcadAcCmColor
                c.SetRGB(R, G, B)
                Return c
            End Get
            Set(value As AcadAcCmColor)
                If value Is Nothing Then Throw Acad.Invalid("TrueColor")
                R = value.Red : G = value.Green : B = value.Blue
                doc.Changed()
            End Set
        End Property
    End Class

    Public Class AcadUtility
        Private ReadOnly doc As Interop.AcadDocument
        Private ReadOnly steps As New Queue(Of String)
        Friend Sub New(d As Interop.AcadDocument, script As String())
            doc = d
            For Each s In script.Select(Function(l) l.Trim()).Where(Function(l) l <> "" AndAlso Not l.StartsWith("#"))
                steps.Enqueue(s)
            Next
        End Sub

        ''' <summary>Takes the next step; raises unless it is of the kind asked. Returns its words after the kind.</summary>
        Friend Function NextStep(kind As String, prompt As Object) As String()
            If steps.Count = 0 Then Throw Acad.Cancelled(prompt)
            Dim w = steps.Dequeue().Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If Not w(0).Equals(kind, StringComparison.OrdinalIgnoreCase) Then Throw Acad.Cancelled(prompt)
            Return w.Skip(1).ToArray()
        End Function

        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As Object = Nothing) As Object
            Dim p = Acad.Pt(NextStep("point", Prompt)(0))
            Return New Double() {p(0), p(1), 0}
        End Function

        Public Sub GetEntity(ByRef Obj As Object, ByRef PickedPoint As Object, Optional Prompt As Object = Nothing)
            Dim w = NextStep("entity", Prompt)
            Dim ent = doc.ModelSpace.Find(CInt(w(0)))
            If ent Is Nothing OrElse Not ent.Visible Then Throw Acad.Cancelled(Prompt)
            Dim p = Acad.Pt(w(1))
            Obj = ent
            PickedPoint = New Double() {p(0), p(1), 0}
        End Sub
    End Class

    Public Class AcadModelSpace
        Implements IEnumerable
        Private ReadOnly doc As Interop.AcadDocument
        Friend ReadOnly Items As New List(Of AcadEntity)
        Friend Sub New(d As Interop.AcadDocument)
            doc = d
        End Sub
        Friend Function Append(e As AcadEntity) As AcadEntity
            e.Id = Items.Count + 1
            Items.Add(e)
            doc.Changed()
            Return e
        End Function
        Friend Function Find(id As Integer) As AcadEntity
            Return Items.FirstOrDefault(Function(e) e.Id = id)
        End Function
        ''' <summary>A new entity goes on the active layer.</summary>
        Private Function NewOnActive(e As AcadEntity, Optional at As Object = Nothing, Optional size As Double = 0) As AcadEntity
            If at IsNot Nothing Then e.Pts.Add(Acad.Doubles(at).Take(2).ToArray())
            e.Size = size
            e.LayerName = doc.ActiveLayer.Name
            Return Append(e)
        End Function

        Public Function AddLightWeightPolyline(VerticesList As Object) As AcadLWPolyline
            Dim v = Acad.Doubles(VerticesList)
            If v.Length < 4 OrElse v.Length Mod 2 <> 0 Then Throw Acad.Invalid("VerticesList")
            Dim pl As New AcadLWPolyline(doc)
            For k = 0 To v.Length - 1 Step 2
                pl.Pts.Add({v(k), v(k + 1)})
            Next
            Return NewOnActive(pl)
        End Function
        ''' <summary>The stand-in takes the text height equal to the width passed (the add-in passes 30).</summary>
        Public Function AddMText(InsertionPoint As Object, Width As Double, Text As String) As AcadMText
            Return NewOnActive(New AcadMText(doc) With {.Txt = Text}, InsertionPoint, Width)
        End Function
        Public Function AddCircle(Center As Object, Radius As Double) As AcadCircle
            If Radius <= 0 Then Throw Acad.Invalid("Radius")
            Return NewOnActive(New AcadCircle(doc), Center, Radius)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>0-based.</summary>
        Public Function Item(Index As Integer) As AcadEntity
            Return Items(Index)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class AcadSelectionSets
        Friend ReadOnly Doc As Interop.AcadDocument
        Friend Sub New(d As Interop.AcadDocument)
            Doc = d
        End Sub
        Private ReadOnly sets As New Dictionary(Of String, AcadSelectionSet)(StringComparer.OrdinalIgnoreCase)
        Public Function Item(Name As String) As AcadSelectionSet
            If Not sets.ContainsKey(Name) Then Throw New COMException("Key not found", &H80020009)
            Return sets(Name)
        End Function
        Public Function Add(Name As String) As AcadSelectionSet
            If sets.ContainsKey(Name) Then Throw New COMException("Duplicate record name", &H80020009)
            sets(Name) = New AcadSelectionSet(Me, Name)
            Return sets(Name)
        End Function
        Friend Sub Remove(name As String)
            sets.Remove(name)
        End Sub
    End Class

    Public Class AcadSelectionSet
        Private ReadOnly owner As AcadSelectionSets
        Private ReadOnly chosen As New List(Of AcadEntity)
        Friend Sub New(o As AcadSelectionSets, n As String)
            owner = o : Name = n
        End Sub
        Public ReadOnly Property Name As String
        Public Sub SelectOnScreen()
            Dim doc = owner.Doc
            Dim w = doc.Utility.NextStep("select", "Select objects")
            If w.Length = 0 Then Return
            For Each id In w(0).Split(","c).Select(Function(s) CInt(s)).Distinct()
                Dim e = doc.ModelSpace.Find(id)
                If e IsNot Nothing AndAlso e.Visible AndAlso Not chosen.Contains(e) Then chosen.Add(e)
            Next
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return chosen.Count
            End Get
        End Property
        Public Function Item(Index As Integer) As AcadEntity
            Return chosen(Index)
        End Function
        Public Sub Delete()
            owner.Remove(Name)
        End Sub
    End Class

    Public Class AcadBounds
        Public ReadOnly Property MinPoint As Double()
        Public ReadOnly Property MaxPoint As Double()
        Friend Sub New(mn As Double(), mx As Double())
            MinPoint = mn : MaxPoint = mx
        End Sub
    End Class

    ''' <summary>Geometry is kept as 2D points plus a size (circle radius, text height). Members an entity
    ''' type lacks in AutoCAD (Length on a block or MText, ...) are absent, so reading them raises.</summary>
    Public MustInherit Class AcadEntity
        Friend Doc As Interop.AcadDocument
        Friend Id As Integer
        Friend Kind As String
        Friend Pts As New List(Of Double())
        Friend Size As Double
        Friend Txt As String = ""
        Friend IsClosed As Boolean
        Friend LayerName As String = "0"
        Private vis As Boolean = True

        Protected Sub New(d As Interop.AcadDocument, k As String, objName As String)
            Doc = d : Kind = k : ObjectName = objName
        End Sub

        Friend Shared Function Parse(f As String(), d As Interop.AcadDocument) As AcadEntity
            Dim e As AcadEntity
            Select Case f(0).Trim().ToLowerInvariant()
                Case "polyline" : e = New AcadLWPolyline(d)
                Case "circle" : e = New AcadCircle(d) With {.Size = Acad.Num(f(3))}
                Case "hatch" : e = New AcadHatch(d)
                Case "block" : e = New AcadBlockReference(d) With {.Txt = f(3).Trim()}
                Case "mtext" : e = New AcadMText(d) With {.Size = Acad.Num(f(3)), .Txt = String.Join(";", f.Skip(4))}
                Case "line" : e = New AcadLine(d)
                Case Else : Throw New FormatException("Unknown entity kind: " & f(0))
            End Select
            e.LayerName = f(1).Trim()
            Dim ptFields = If(e.Kind = "polyline" OrElse e.Kind = "hatch" OrElse e.Kind = "line", f.Skip(2), f.Skip(2).Take(1))
            For Each s In ptFields
                If s.Trim().Equals("closed", StringComparison.OrdinalIgnoreCase) AndAlso e.Kind = "polyline" Then e.IsClosed = True Else e.Pts.Add(Acad.Pt(s))
            Next
            Return e
        End Function

        Friend Function OutLine() As String
            Dim lay = Doc.Layers.Item(LayerName)
            Dim s = Id & ";" & Kind & ";" & LayerName & ";" & lay.R & "," & lay.G & "," & lay.B & ";" &
                If(vis, "visible", "hidden") & ";" & String.Join(";", Pts.Select(Function(p) Acad.Fmt(p)))
            Select Case Kind
                Case "polyline" : If IsClosed Then s &= ";closed"
                Case "circle" : s &= ";" & Acad.Fmt(Size)
                Case "block" : s &= ";" & Txt
                Case "mtext" : s &= ";" & Acad.Fmt(Size) & ";" & Txt
            End Select
            Return s
        End Function

        Friend Shared Function Pt3(p As Double()) As Double()
            Return {p(0), p(1), 0}
        End Function

        ''' <summary>Sum of the segments, with the closing one when closed.</summary>
        Friend Function Perimeter(closed As Boolean) As Double
            Dim sum = 0.0
            Dim last = If(closed, Pts.Count, Pts.Count - 1)
            For k = 1 To last
                Dim a = Pts(k - 1), b = Pts(k Mod Pts.Count)
                sum += Math.Sqrt((b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2)
            Next
            Return sum
        End Function

        ''' <summary>Area of the polygon the points enclose (shoelace formula), absolute.</summary>
        Friend Function PolygonArea() As Double
            Dim sum = 0.0
            For k = 0 To Pts.Count - 1
                Dim a = Pts(k), b = Pts((k + 1) Mod Pts.Count)
                sum += a(0) * b(1) - b(0) * a(1)
            Next
            Return Math.Abs(sum) / 2
        End Function

        Public ReadOnly Property ObjectName As String
        ''' <summary>The layer must exist, as in AutoCAD.</summary>
        Public Property Layer As String
            Get
                Return LayerName
            End Get
            Set(value As String)
                LayerName = Doc.Layers.Item(value).Name
                Doc.Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return vis
            End Get
            Set(value As Boolean)
                vis = value
                Doc.Changed()
            End Set
        End Property

        ''' <summary>Adds a duplicate on the same layer to model space and returns it.</summary>
        Public Function Copy() As Object
            Dim c = CType(MemberwiseClone(), AcadEntity)
            c.Pts = Pts.Select(Function(p) CType(p.Clone(), Double())).ToList()
            Return Doc.ModelSpace.Append(c)
        End Function

        Public ReadOnly Property Bounds As AcadBounds
            Get
                Dim r = If(Kind = "circle", Size, 0)
                Return New AcadBounds({Pts.Min(Function(p) p(0)) - r, Pts.Min(Function(p) p(1)) - r, 0},
                                      {Pts.Max(Function(p) p(0)) + r, Pts.Max(Function(p) p(1)) + r, 0})
            End Get
        End Property

        ''' <summary>Scales positions about the base point, and the radius or text height.</summary>
        Public Sub ScaleEntity(BasePoint As Object, ScaleFactor As Double)
            If ScaleFactor <= 0 Then Throw Acad.Invalid("ScaleFactor")
            Dim b = Acad.Doubles(BasePoint)
            Pts = Pts.Select(Function(p) New Double() {b(0) + (p(0) - b(0)) * ScaleFactor, b(1) + (p(1) - b(1)) * ScaleFactor}).ToList()
            Size *= ScaleFactor
            Doc.Changed()
        End Sub
    End Class

    Public Class AcadLWPolyline
        Inherits AcadEntity
        Friend Sub New(d As Interop.AcadDocument)
            MyBase.New(d, "polyline", "AcDbPolyline")
        End Sub
        Public Property Closed As Boolean
            Get
                Return IsClosed
            End Get
            Set(value As Boolean)
                IsClosed = value
                Doc.Changed()
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Perimeter(IsClosed)
            End Get
        End Property
        ''' <summary>As if closed, open or not.</summary>
        Public ReadOnly Property Area As Double
            Get
                Return PolygonArea()
            End Get
        End Property
        ''' <summary>Vertex i as {x, y}.</summary>
        Public Function Coordinate(Index As Integer) As Object
            Return Pts(Index).Clone()
        End Function
        ''' <summary>Inserts the vertex at Index; Index = vertex count appends.</summary>
        Public Sub AddVertex(Index As Integer, Point As Object)
            If Index < 0 OrElse Index > Pts.Count Then Throw Acad.Invalid("Index")
            Pts.Insert(Index, Acad.Doubles(Point).Take(2).ToArray())
            Doc.Changed()
        End Sub
    End Class

    Public Class AcadCircle
        Inherits AcadEntity
        Friend Sub New(d As Interop.AcadDocument)
            MyBase.New(d, "circle", "AcDbCircle")
        End Sub
        Public ReadOnly Property Center As Object
            Get
                Return Pt3(Pts(0))
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return Size
            End Get
        End Property
        Public ReadOnly Property Circumference As Double
            Get
                Return 2 * Math.PI * Size
            End Get
        End Property
        Public ReadOnly Property Area As Double
            Get
                Return Math.PI * Size * Size
            End Get
        End Property
    End Class

    Public Class AcadHatch
        Inherits AcadEntity
        Friend Sub New(d As Interop.AcadDocument)
            MyBase.New(d, "hatch", "AcDbHatch")
        End Sub
        Public ReadOnly Property Area As Double
            Get
                Return PolygonArea()
            End Get
        End Property
    End Class

    ''' <summary>An entity placed at one point.</summary>
    Public MustInherit Class AcadPlacedEntity
        Inherits AcadEntity
        Protected Sub New(d As Interop.AcadDocument, k As String, objName As String)
            MyBase.New(d, k, objName)
        End Sub
        Public ReadOnly Property InsertionPoint As Object
            Get
                Return Pt3(Pts(0))
            End Get
        End Property
    End Class

    Public Class AcadBlockReference
        Inherits AcadPlacedEntity
        Friend Sub New(d As Interop.AcadDocument)
            MyBase.New(d, "block", "AcDbBlockReference")
        End Sub
    End Class

    Public Class AcadMText
        Inherits AcadPlacedEntity
        Friend Sub New(d As Interop.AcadDocument)
            MyBase.New(d, "mtext", "AcDbMText")
        End Sub
        Public ReadOnly Property TextString As String
            Get
                Return Txt
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Size
            End Get
        End Property
    End Class

    Public Class AcadLine
        Inherits AcadEntity
        Friend Sub New(d As Interop.AcadDocument)
            MyBase.New(d, "line", "AcDbLine")
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return Perimeter(False)
            End Get
        End Property
    End Class

End Namespace
