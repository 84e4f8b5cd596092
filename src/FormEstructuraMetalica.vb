' Lets the user look up steel profiles in the reference workbook "Perfiles acero.xlsx" and hands
' the picks to MetalicStructureModule to add, edit, save or quantify them. Typing in CmbPerfilImca
' filters the LISTA sheet into ListBoxDenominacion. Picking a denomination sets Hoja and appends
' "-", which re-runs the text handler to list that sheet's sizes into the metric and imperial
' lists. Picking a size replaces the text after the dash and calls BuscaDatosEMC with the shared
' fields Hoja, peso, perimetro and perfil. Every handler logs errors and shows one generic
' message, and the reference workbook is closed when the form is disposed.
Imports Microsoft.Office.Interop

Public Class FormEstructuraMetalica
    ''' <summary>
    ''' Declared with upper bound 1, so it holds two elements (indices 0 and 1); it is passed with
    ''' arregloDat2 to EMCCverificacion when quantifying.
    ''' </summary>
    Public arregloDat1(1) As Double
    ''' <summary>
    ''' Upper bound 2 gives three elements (indices 0 to 2).
    ''' </summary>
    Public arregloDat2(2) As Double
    ''' <summary>
    ''' Sheet name taken from column 1 of the LISTA row that holds the chosen denomination; the size
    ''' lists are read from this sheet and it is passed to BuscaDatosEMC. It keeps its last value
    ''' until another denomination is matched.
    ''' </summary>
    Public Hoja As String
    ''' <summary>
    ''' Count of characters after the first dash in CmbPerfilImca. The size list handlers cut this
    ''' many characters off the end before appending the picked size, so a new pick replaces the old
    ''' one instead of piling onto it.
    ''' </summary>
    Public delta As Integer
    Public peso As Double
    Public perimetro As Double
    ''' <summary>
    ''' Text after the first dash, set by the text handler and used both as the size filter and as
    ''' an argument to BuscaDatosEMC.
    ''' </summary>
    Public perfil As String
    ''' <summary>
    ''' Resolved next to the running executable; the text handler opens it read-only when the
    ''' workbook is not already open.
    ''' </summary>
    Public Shared perfilesAceroPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Perfiles acero.xlsx")

    ''' <summary>
    ''' Shared, so the last chosen colour outlives any one instance of the form.
    ''' </summary>
    Private Shared selectedColor As Color

    Private Sub BtnColorTrazoSelect_Click(sender As Object, e As EventArgs) Handles BtnColorTrazoSelect.Click
        Try
            Dim colorDialog As New ColorDialog()

            ' Only an OK result changes anything; a cancelled dialog leaves the button colour and
            ' the module untouched.
            If colorDialog.ShowDialog() = DialogResult.OK Then
                selectedColor = colorDialog.Color
                BtnColorTrazoSelect.BackColor = selectedColor
                MetalicStructureModule.EstablecerColorEMC(selectedColor)
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CmbPerfilImca_DropDown(sender As Object, e As EventArgs) Handles CmbPerfilImca.DropDown
        Try
            ' CInt throws if the label holds non-numeric text, which lands in the Catch below.
            Dim numer As Integer = CInt(LblPerfilCount.Text)

            If numer > 0 Then
                ' The displayed position is the CompruebaEMC result plus one, so that result is
                ' treated as a zero-based index and is passed unchanged to CargarEMC; BtnEditar
                ' subtracts the one again.
                LblPerfilCurrent.Text = CStr(MetalicStructureModule.CompruebaEMC(numer) + 1)
                MetalicStructureModule.CargarEMC(MetalicStructureModule.CompruebaEMC(numer))
                ' The text handler clears ChkPeso whenever the profile text changes, so handlers
                ' that load or change a stored profile set it back afterwards.
                ChkPeso.Checked = True
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnCargar_Click(sender As Object, e As EventArgs) Handles BtnCargar.Click
        Try
            MetalicStructureModule.CargarPerfiles()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnAgregar_Click(sender As Object, e As EventArgs) Handles BtnAgregar.Click
        Try
            MetalicStructureModule.EMCAverificacion()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnOcultar_Click(sender As Object, e As EventArgs) Handles BtnOcultar.Click
        Try
            ' Clearing a combo's Items can reset its text, so each displayed value is captured
            ' first and restored after the lists are emptied.
            Dim hojasprev = CmbHojaA50.Text
            Dim hoja1prev = CmbHojaA36.Text
            Dim perimfprev = CmbPerimetro.Text
            CmbHojaA50.Items.Clear()
            CmbHojaA36.Items.Clear()
            CmbPerimetro.Items.Clear()
            CmbHojaA50.Text = hojasprev
            CmbHojaA36.Text = hoja1prev
            CmbPerimetro.Text = perimfprev
            ' Hiding rather than closing keeps this instance and its fields; the Disposed cleanup
            ' does not run here.
            Me.Hide()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEstructuraMetalica_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call OptimizeCode()
            Me.FormBorderStyle = FormBorderStyle.Fixed3D
            ChkPeso.Checked = True
            TxtDesperdicio.Text = "1.05"
            TxtEtiqueta.Text = "1"
            TxtEscalaDWG.Text = "1"
            LblPeso.Text = ""
            LblPerimetro.Text = ""
            ' Both grades are offered and A-50 is preselected; CmbCuantificar has a single choice,
            ' selected at once.
            CmbGrado.Items.AddRange(New Object() {"A-50", "A-36"})
            CmbCuantificar.Items.AddRange(New Object() {"Unico"})
            CmbCuantificar.SelectedItem = "Unico"
            CmbGrado.Text = "A-50"
            MetalicStructureModule.LoadWorksheetLists()
            MetalicStructureModule.InitializeFormMetalicEstructureReference()
            Call DeOptimizeCode()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEstructuraMetalica_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Call OptimizeCode()
        Call DeOptimizeCode()
    End Sub

    Private Sub BtnCuantificar_Click(sender As Object, e As EventArgs) Handles BtnCuantificar.Click
        ' The handler is unstructured so the error mode can change partway: failures in
        ' EMCCverificacion go to the log, then GoTo 0 clears that handler and Resume Next follows.
        On Error GoTo ErrorHandler

        MetalicStructureModule.EMCCverificacion(arregloDat1, arregloDat2)
        On Error GoTo 0
        On Error Resume Next
        ' AppActivate raises an error when no window has the given title. Under Resume Next that
        ' error is ignored, so both titles are tried and whichever matches brings Excel forward.
        AppActivate("Microsoft Excel")
        AppActivate("Excel")
        Exit Sub

ErrorHandler:
        Logger.LogError(Err.GetException(), "Cuantificador - Error desconocido (!)")
        MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub BtnEliminar_Click(sender As Object, e As EventArgs) Handles BtnEliminar.Click
        Try
            ' Delete runs only when at least one profile exists; otherwise the user gets a notice
            ' and nothing else changes.
            If CInt(LblPerfilCount.Text) > 0 Then
                MetalicStructureModule.EliminarPerfil()
                ChkPeso.Checked = True
            Else
                MsgBox("No hay perfil que eliminar")
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnCroquis_Click(sender As Object, e As EventArgs) Handles BtnCroquis.Click
        Try
            ProcessModule.Capturar_Croquis()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnGuardar_Click(sender As Object, e As EventArgs) Handles BtnGuardar.Click
        Try
            ' The same count guard as delete, but parsed with CDbl.
            If CDbl(LblPerfilCount.Text) > 0 Then
                MetalicStructureModule.GuardarDatosEMC()
                MsgBox("Los datos se han guardado exitosamete")
            Else
                MsgBox("No hay datos que guardar!")
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ListBoxSistemaMetrico_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxSistemaMetrico.SelectedIndexChanged
        Try
            ' Setting Text fires TextChanged at once, which recomputes delta and perfil from the
            ' new text. BuscaDatosEMC below therefore sees the new size. Example: "IPR-10" has its
            ' dash at 4 and length 6, so delta is 2; picking "10x22" yields Left(text, 4) = "IPR-"
            ' followed by "10x22".
            CmbPerfilImca.Text = Strings.Left(CmbPerfilImca.Text, Len(CmbPerfilImca.Text) - delta) & ListBoxSistemaMetrico.Items(ListBoxSistemaMetrico.SelectedIndex)
            MetalicStructureModule.BuscaDatosEMC(Hoja, peso, perimetro, perfil)
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ListBoxSistemaIngles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxSistemaIngles.SelectedIndexChanged
        Try
            ' Same replacement as the metric list, taking the size from the imperial list instead.
            CmbPerfilImca.Text = Strings.Left(CmbPerfilImca.Text, Len(CmbPerfilImca.Text) - delta) & ListBoxSistemaIngles.Items(ListBoxSistemaIngles.SelectedIndex)
            MetalicStructureModule.BuscaDatosEMC(Hoja, peso, perimetro, perfil)
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ListBoxDenominacion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxDenominacion.SelectedIndexChanged
        Dim wbkPAcero As Excel.Workbook
        Try
            Dim indexRow As Integer = 3
            Dim indexCol As Integer = 1
            ' This assignment already fires TextChanged, which rebuilds ListBoxDenominacion for
            ' the full denomination text.
            CmbPerfilImca.Text = ListBoxDenominacion.Items(ListBoxDenominacion.SelectedIndex)
            wbkPAcero = GetOpenendWorkbook("Perfiles acero.xlsx")
            If CmbPerfilImca.Text <> "" Then
Siguiente_hoja:
                ' LISTA is scanned from row 3. Each row is read left to right until an empty cell,
                ' and the scan stops at a row whose first cell is empty. Every match overwrites
                ' Hoja with that row's column 1, so the last matching row wins.
                While wbkPAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value <> ""
                    Do While wbkPAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value <> ""
Siguiente_columna:
                        If wbkPAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value = CmbPerfilImca.Text Then
                            Hoja = wbkPAcero.Worksheets("LISTA").Cells(indexRow, 1).Value
                        End If
                        indexCol = indexCol + 1
                    Loop
                    indexCol = 1
                    indexRow = indexRow + 1
                End While
            End If
            ' The trailing dash makes the text handler take its delta = 0 branch, listing every
            ' size of Hoja. With an empty pick, Hoja keeps its earlier value.
            CmbPerfilImca.Text = CmbPerfilImca.Text & "-"
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnPerfilRight_Click(sender As Object, e As EventArgs) Handles BtnPerfilRight.Click
        Try
            ' The move happens only when profiles exist, but ChkPeso is set back either way.
            If CDbl(LblPerfilCount.Text) > 0 Then
                MetalicStructureModule.SubeEMC()
            End If
            ChkPeso.Checked = True
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnPerfilLeft_Click(sender As Object, e As EventArgs) Handles BtnPerfilLeft.Click
        Try
            If CDbl(LblPerfilCount.Text) > 0 Then
                MetalicStructureModule.BajaEMC()
            End If
            ChkPeso.Checked = True
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every change to the profile text, including changes made by code. It rebuilds the
    ''' denomination list from LISTA and both size lists from Hoja.
    ''' </summary>
    Private Sub CmbPerfilImca_TextChanged(sender As Object, e As EventArgs) Handles CmbPerfilImca.TextChanged
        On Error GoTo ErrorHandler
        Dim wbPerfilesAcero As Excel.Workbook
        ' Nothing when the reference workbook is not open yet; it is opened further down only when
        ' the text is not empty.
        wbPerfilesAcero = GetOpenendWorkbook("Perfiles acero.xlsx")

        Dim indexRow = 3
        Dim indexCol = 1
        Dim txt As String
        Dim activeWkb As String
        txt = CmbPerfilImca.Text
        ' Any text change clears the shown weight and perimeter and restarts TxtConsecutivo at 1.
        ChkPeso.Checked = False
        ListBoxDenominacion.Visible = True
        ListBoxDenominacion.Items.Clear()
        LblPeso.Text = ""
        LblPerimetro.Text = ""
        TxtConsecutivo.Text = 1

        ' se crean los listbox con las denominaciones y con los diámetros y pesos con los perfiles de la libreria!!!!!
        activeWkb = excelApp.ActiveWorkbook.Name

        If txt <> "" Then
            ' From here to the end an error is skipped and the next line runs, so a loop whose
            ' condition fails would run its body for ever: the loops run only once the reference
            ' workbook is open (else the lists stay empty, not logged) and the sizes once Hoja is set.
            On Error Resume Next
            If wbPerfilesAcero Is Nothing Then
                OptimizeCode()
                ' The workbook is opened read-only and its window hidden. The workbook that was
                ' active before is then reactivated, and focus returns to this form.
                excelApp.Workbooks.Open(Filename:=perfilesAceroPath, ReadOnly:=True)
                wbPerfilesAcero = GetOpenendWorkbook("Perfiles acero.xlsx")
                wbPerfilesAcero.Activate()
                wbPerfilesAcero.Windows.Item(1).Visible = False
                excelApp.Workbooks(activeWkb).Activate()
                Call Me.Activate()
            End If
            If wbPerfilesAcero Is Nothing Then Exit Sub
            While wbPerfilesAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value <> ""
                Do While wbPerfilesAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value <> ""
siguiente_columna:
                    ' InStr returns the match position, and any non-zero value counts as True, so
                    ' this is a case-insensitive substring match: "ipr" finds "IPR 305". Matches
                    ' from every column are added.
                    If InStr(LCase(wbPerfilesAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value), LCase(txt)) Then
                        ListBoxDenominacion.Items.Add(wbPerfilesAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value)
                    End If
                    indexCol = indexCol + 1
                Loop
                indexCol = 1
                indexRow = indexRow + 1
            End While
        End If

        indexRow = 3
        indexCol = 1
        If LCase(txt) = "todo" Then
            While wbPerfilesAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value <> ""
                ListBoxDenominacion.Items.Add(wbPerfilesAcero.Worksheets("LISTA").Cells(indexRow, indexCol).Value)
                indexRow = indexRow + 1
            End While
        End If

        ListBoxSistemaMetrico.Items.Clear()
        ListBoxSistemaIngles.Items.Clear()
        ' InStr finds the first dash, so everything after it counts as the size part.
        If InStr(CmbPerfilImca.Text, "-") Then
            ' A dash as the last character means no size has been typed yet. delta is reset to 0
            ' and the whole sheet is listed: column 1 into the metric list and column 2 into the
            ' imperial one, from row 4 down to the first empty cell of each column.
            If Len(CmbPerfilImca.Text) = InStr(CmbPerfilImca.Text, "-") Then
                delta = 0
                indexRow = 4
                ' Listing needs Hoja, which is set only by a denomination pick.
                If Hoja <> "" Then
siguienteRow:
                    While wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 1).Value <> ""
                        ListBoxSistemaMetrico.Items.Add(wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 1).Value)
                        indexRow = indexRow + 1
                    End While
                    indexRow = 4
                    While wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 2).Value <> ""
                        ListBoxSistemaIngles.Items.Add(wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 2).Value)
                        indexRow = indexRow + 1
                    End While
                End If
            Else
                ' Example: "W-8" has its dash at 2 and length 3, giving delta 1 and perfil "8".
                ' Only sizes containing "8", ignoring case, are then listed in each column.
                delta = Len(CmbPerfilImca.Text) - InStr(CmbPerfilImca.Text, "-")
                perfil = Strings.Right(CmbPerfilImca.Text, Len(CmbPerfilImca.Text) - InStr(CmbPerfilImca.Text, "-"))
                indexRow = 4
                If Hoja <> "" Then
siguienteRow2:
                    While wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 1).Value <> ""
siguienteColumna2:
                        If InStr(LCase(wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 1).Value), LCase(perfil)) Then
                            ListBoxSistemaMetrico.Items.Add(wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 1).Value)
                        End If
                        indexRow = indexRow + 1
                    End While
                    indexRow = 4
siguienteRow3:
                    While wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 2).Value <> ""
siguienteColumna3:
                        If InStr(LCase(wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 2).Value), LCase(perfil)) Then
                            ListBoxSistemaIngles.Items.Add(wbPerfilesAcero.Worksheets(Hoja).Cells(indexRow, 2).Value)
                        End If
                        indexRow = indexRow + 1
                    End While
                End If
            End If
        End If
        ' Keeps normal completion from falling into the error block below.
        Exit Sub
ErrorHandler:
        Logger.LogError(Err.GetException(), "Cuantificador - Error desconocido (!)")
        MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    Private Sub BtnEditar_Click(sender As Object, e As EventArgs) Handles BtnEditar.Click
        Try
            ' Compares the label text, so only the exact string "0" counts as empty.
            If LblPerfilCount.Text = "0" Then
                MsgBox("No hay perfiles para editar.")
                Exit Sub
            End If
            ' LblPerfilCurrent is one-based for display, so one is subtracted before calling
            ' EditarEMC.
            MetalicStructureModule.EditarEMC(CInt(LblPerfilCurrent.Text) - 1)
            ChkPeso.Checked = True
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormEstructuraMetalica_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            ' Alerts are turned off so closing the reference workbook does not stop on a prompt,
            ' then turned back on.
            excelApp.DisplayAlerts = False
            Dim wbpacero As Object
            wbpacero = GetOpenendWorkbook("Perfiles acero.xlsx")
            If wbpacero IsNot Nothing Then
                wbpacero.Close()
            End If
            excelApp.DisplayAlerts = True
            Call DeOptimizeCode()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
