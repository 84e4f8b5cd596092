' Stand-in for Excel as the add-in's host: opens the workbook named on the command line (a new one
' when that file does not exist yet), starts the AutoCAD stand-in when SELVIMEX_ACAD_DRAWING is set, loads the add-in as VSTO does
' (ThisAddIn with its Application, Startup, the ribbons and their Load), shows the ribbon's buttons in
' a window titled with Application.Caption, and saves the workbook when that window closes.
Module Host
    Sub Main(args As String())
        Dim excelApp As New Microsoft.Office.Interop.Excel.Application()
        Dim archivo = IO.Path.GetFullPath(If(args.Length > 0, args(0), "Libro1.xlsx"))
        Dim libro = If(IO.File.Exists(archivo), excelApp.Workbooks.Open(archivo), excelApp.Workbooks.Add())
        Autodesk.AutoCAD.Interop.AcadApplication.StartFromSettings()

        Dim addIn As New selvimex.ThisAddIn(excelApp)
        Dim ventana As New Form With {.Text = excelApp.Caption, .Width = 900, .Height = 260}
        Dim botones As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        ventana.Controls.Add(botones)
        For Each ribbon In addIn.Load()
            For Each grupo In ribbon.Tabs.SelectMany(Function(t) t.Groups)
                botones.Controls.Add(New Label With {.Text = grupo.Label & ":", .AutoSize = True})
                For Each item In grupo.Items
                    Dim boton = item
                    Dim control As New Button With {.Text = boton.Label, .Enabled = boton.Enabled, .AutoSize = True}
                    AddHandler control.Click, Sub() boton.PerformClick()
                    botones.Controls.Add(control)
                Next
                botones.SetFlowBreak(botones.Controls(botones.Controls.Count - 1), True)
            Next
        Next
        AddHandler ventana.FormClosed, Sub()
                                           addIn.Unload()
                                           libro.SaveAs(archivo)
                                       End Sub
        Application.Run(ventana)
    End Sub
End Module
