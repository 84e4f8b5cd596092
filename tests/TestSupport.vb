Imports System.Reflection

''' <summary>
''' Answers the dialogs (MsgBox, MessageBox, InputBox, ColorDialog, file dialogs) that open while an
''' action runs, and records what each one said.
''' </summary>
Public Module Dialogs
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Runs action; each modal dialog gets the next answer: a button's text ("OK", "Yes", "No",
    ''' "Cancel"), "text:..." for an InputBox, "color:R,G,B" for a ColorDialog or "file:path" for a
    ''' file dialog. With no answers left, Cancel (or OK) is clicked. Returns "title: message" per dialog.
    ''' </summary>
    Public Function Run(action As Action, ParamArray answers() As String) As List(Of String)
        Dim seen As New List(Of String)
        Dim pending As New Queue(Of String)(answers)
        Dim handled As New HashSet(Of Form)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f)).ToList()
                        handled.Add(dialog)
                        seen.Add(Describe(dialog))
                        Answer(dialog, If(pending.Count > 0, pending.Dequeue(), ""))
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return seen
    End Function

    Private Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Function Describe(dialog As Form) As String
        Dim field = dialog.GetType().GetField("msgbox_text", Hidden)
        If field IsNot Nothing Then Return dialog.Text & ": " & CStr(field.GetValue(dialog))
        Dim label = AllControls(dialog).OfType(Of Label)().FirstOrDefault()
        Return dialog.Text & If(label Is Nothing, "", ": " & label.Text)
    End Function

    Private Sub Answer(dialog As Form, reply As String)
        Dim owner = dialog.GetType().GetField("owner", Hidden)?.GetValue(dialog)
        Dim button = "OK"
        If TypeOf owner Is FileDialog Then
            ' Mono's file dialog lists its folder on a thread that fails if the dialog closes first.
            Dim vfs = GetType(FileDialog).GetField("vfs", Hidden).GetValue(owner)
            TryCast(vfs.GetType().GetField("worker", Hidden).GetValue(vfs), Threading.Thread)?.Join(5000)
        End If
        If reply.StartsWith("text:") Then
            AllControls(dialog).OfType(Of TextBox)().First().Text = reply.Substring(5)
        ElseIf reply.StartsWith("color:") Then
            Dim rgb = reply.Substring(6).Split(","c).Select(AddressOf Integer.Parse).ToArray()
            DirectCast(owner, ColorDialog).Color = Color.FromArgb(rgb(0), rgb(1), rgb(2))
        ElseIf reply.StartsWith("file:") Then
            Dim names = AllControls(dialog).OfType(Of ComboBox)().Where(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).First()
            names.Text = reply.Substring(5)
            button = If(TypeOf owner Is SaveFileDialog, "Save", "Open")
        ElseIf reply <> "" Then
            button = reply
        Else
            button = If(AllControls(dialog).OfType(Of Button)().Any(Function(b) b.Text = "Cancel"), "Cancel", "OK")
        End If
        Dim target = AllControls(dialog).OfType(Of Button)().FirstOrDefault(Function(b) b.Text = button)
        If target Is Nothing Then dialog.Close() Else target.PerformClick()
    End Sub
End Module

''' <summary>
''' One run of the add-in as the host loads it: the Excel stand-in with a workbook built by the
''' test, the host's window titled with Excel's caption (for AppActivate), ThisAddIn, and the AutoCAD
''' stand-in when a drawing is given. Ribbon handlers are called
''' directly, since the licence check refuses on this machine.
''' </summary>
Public NotInheritable Class World
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "selvimex-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly App As New Excel.Application()
    Public ReadOnly Book As Excel.Workbook
    Public ReadOnly Acad As Autodesk.AutoCAD.Interop.AcadApplication
    Private ReadOnly formsBefore As Form()

    ''' <summary>build fills a new ClosedXML workbook; drawing and picks are the AutoCAD stand-in's files.</summary>
    Public Sub New(build As Action(Of ClosedXML.Excel.XLWorkbook), Optional drawing As String = Nothing, Optional picks As String = "", Optional name As String = "libro.xlsx")
        Directory.CreateDirectory(Folder)
        Dim libro = Path.Combine(Folder, name)
        Using wb As New ClosedXML.Excel.XLWorkbook()
            build(wb)
            wb.SaveAs(libro)
        End Using
        Book = App.Workbooks.Open(libro)
        Dim addIn As New selvimex.ThisAddIn(App)
        selvimex.ProcessModule.excelApp = Nothing
        formsBefore = Application.OpenForms.Cast(Of Form)().ToArray()
        Call New Form With {.Text = App.Caption}.Show()
        If drawing IsNot Nothing Then
            File.WriteAllText(Path.Combine(Folder, "plano.txt"), drawing)
            File.WriteAllText(Path.Combine(Folder, "picks.txt"), picks)
            Acad = Autodesk.AutoCAD.Interop.AcadApplication.Start(Path.Combine(Folder, "plano.txt"), Path.Combine(Folder, "picks.txt"))
        End If
    End Sub

    ''' <summary>Calls the ribbon button's Click handler, as a click does once the licence is valid.</summary>
    Public Shared Sub Click(button As String)
        Dim handler = GetType(selvimex.CuantificadorGDRibbon).GetMethod(button & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using ribbon As New selvimex.CuantificadorGDRibbon()
            handler.Invoke(ribbon, {Nothing, Nothing})
        End Using
    End Sub

    ''' <summary>Screen updating, events and automatic calculation are back on.</summary>
    Public Sub ExcelRestaurado()
        Assert.Equal({True, True}, {App.ScreenUpdating, App.EnableEvents})
        Assert.Equal(Excel.XlCalculation.xlCalculationAutomatic, App.Calculation)
    End Sub

    ''' <summary>Saves the workbook and opens the saved file with ClosedXML, to read what was written.</summary>
    Public Function Saved() As ClosedXML.Excel.XLWorkbook
        Book.Save()
        Return New ClosedXML.Excel.XLWorkbook(Path.Combine(Folder, Book.Name))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().Except(formsBefore).ToList()
            f.Dispose()
        Next
        If Acad IsNot Nothing Then Autodesk.AutoCAD.Interop.AcadApplication.Stop()
        For Each wb As Excel.Workbook In App.Workbooks.Cast(Of Excel.Workbook)().ToList()
            wb.Close(SaveChanges:=False)
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
