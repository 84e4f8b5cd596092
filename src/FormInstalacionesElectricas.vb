' A Windows Forms window, shown over the running Excel instance, for building "cedulas" and their
' cables and for quantifying them into the active workbook. Almost every handler checks the text
' fields and then delegates the real work to ElectricalInstallationModule, with ProcessModule
' supplying the Excel application and the OptimizeCode/DeOptimizeCode pair. The counts shown in
' txtCedula1 and txtCable1 serve as guards: several actions run only when those counts are above
' zero. ElectricalInstallationModule.textChangedFromUser is shared state: loads set it to False so
' that txtCedulaEtiqueta_TextChanged ignores text the code writes itself. Failures are logged and
' reported with the same generic message box.
Imports System.Windows.Forms.Form
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop
Imports ExcelApp = Microsoft.Office.Interop.Excel.Application
Imports MySql.Data.MySqlClient
Imports System.Math

Public Class FormInstalacionesElectricas


    ''' <summary>
    ''' Holds a single FormAuxiliarForm2 per form instance; ShowAuxliarForm2 reuses it, and
    ''' btnCedulaCrear_Click closes it and sets it back to Nothing.
    ''' </summary>
    Private auxiliarForm2 As FormAuxiliarForm2 = Nothing


    ''' <summary>
    ''' Shared, so one value serves every instance of this form; it starts as the default Color
    ''' (Nothing for a structure) until the user picks a color in btnCedulaColor_Click.
    ''' </summary>
    Private Shared selectedColor As Color = Nothing

    ''' <summary>
    ''' Recreates the window when it is Nothing or has been disposed (for example, after the user
    ''' closed it), because calling Show on a disposed form would throw.
    ''' </summary>
    Public Sub ShowAuxliarForm2()
        If auxiliarForm2 Is Nothing OrElse auxiliarForm2.IsDisposed Then
            auxiliarForm2 = New FormAuxiliarForm2()
        End If
        auxiliarForm2.Show()
    End Sub


    ''' <summary>
    ''' Resets the cedula inputs to their starting values: consecutive 1, code "-" and a transparent
    ''' color swatch. Setting txtCedulaCodigo.Text raises CeCodigo_TextChanged only when the text
    ''' actually changes.
    ''' </summary>
    Public Sub InitialStateFormIE()
        txtCedulaConsecutivo.Text = "1"
        txtCedulaCodigo.Text = "-"
        btnCedulaColor.BackColor = Color.Transparent
    End Sub

    Private Sub FormInstalacionesElectricas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' OptimizeCode and DeOptimizeCode bracket only the window setup; the data load below
            ' runs after DeOptimizeCode.
            ProcessModule.OptimizeCode()
            ExcelFormHelper.ShowOverExcel(Me)
            Me.FormBorderStyle = FormBorderStyle.Fixed3D
            ' The combo offers the single choice "Unico"; selecting it by value works because the
            ' item is that same string.
            Me.CmbCuantificar.Items.AddRange(New Object() {"Unico"})
            Me.CmbCuantificar.SelectedItem = "Unico"
            Me.CmbCuantificar.Select()

            ProcessModule.DeOptimizeCode()
            'cargamos la información de las cedulas
            ElectricalInstallationModule.InitializeFormIERReference()
            InitialStateFormIE()
            ' With the flag False, txtCedulaEtiqueta_TextChanged returns at once, so labels that
            ' CargarCables writes into the controls do not start a cedula lookup.
            ElectricalInstallationModule.textChangedFromUser = False
            ElectricalInstallationModule.CargarCables()
            ElectricalInstallationModule.textChangedFromUser = True
        Catch ex As Exception
            ' Restores the flag on failure as well; otherwise later edits the user types into the
            ' label would be ignored.
            ElectricalInstallationModule.textChangedFromUser = True
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the description when the cable code changes by passing "a", whereas the cedula
    ''' code handlers pass "e".
    ''' </summary>
    Private Sub CaCodigo_TextChanged(sender As Object, e As EventArgs) Handles txtCableCodigo.TextChanged
        Try
            ElectricalInstallationModule.DesConcepto("a")
        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Creates a new FormAuxiliarForm3 on every mouse release, unlike FormAuxiliarForm2, which is
    ''' reused, so repeated clicks open separate windows.
    ''' </summary>
    Private Sub CaCodigo_MouseUp(sender As Object, e As MouseEventArgs) Handles txtCableCodigo.MouseUp
        Try
            Dim myForm As New FormAuxiliarForm3
            myForm.Show()
            ElectricalInstallationModule.DesConcepto("a")
        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub CeCodigo_TextChanged(sender As Object, e As EventArgs) Handles txtCedulaCodigo.TextChanged
        Try
            ElectricalInstallationModule.DesConcepto("e")
        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling the dialog leaves selectedColor, the button color and the module's color
    ''' unchanged.
    ''' </summary>
    Private Sub btnCedulaColor_Click(sender As Object, e As EventArgs) Handles btnCedulaColor.Click
        Try
            Dim colorDialog As New ColorDialog()
            If colorDialog.ShowDialog() = DialogResult.OK Then
                selectedColor = colorDialog.Color
                btnCedulaColor.BackColor = selectedColor
                ElectricalInstallationModule.EstablecerColorIER(selectedColor)
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes and releases the helper window before creating a cedula, so the next ShowAuxliarForm2
    ''' call builds a fresh instance.
    ''' </summary>
    Private Sub btnCedulaCrear_Click(sender As Object, e As EventArgs) Handles btnCedulaCrear.Click
        Try

            ' En caso de que auxiliarForm2 esté abierto, cerrarlo
            If auxiliarForm2 IsNot Nothing Then
                auxiliarForm2.Close()
                auxiliarForm2.Dispose()
                auxiliarForm2 = Nothing
            End If

            ' The label is the required first field. CInt on txtCedula1 throws on non-numeric
            ' text, and the catch below handles that.
            If txtCedulaEtiqueta.Text <> "" Then
                ElectricalInstallationModule.CrearCedula(CInt(txtCedula1.Text))
                ' Saves right after creation, so the new cedula is persisted without a separate
                ' press of Guardar.
                ElectricalInstallationModule.GuardarDatosIER()
            Else
                MsgBox("Falta nombre del primer campo de (Etiqueta)")

            End If

        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnGuardar_Click(sender As Object, e As EventArgs) Handles btnGuardar.Click
        Try
            ' CDbl throws if the count is empty or not numeric, which ends in the generic error
            ' message rather than the "nothing to save" notice.
            If CDbl(txtCedula1.Text) > 0 Then
                ' Writing back the trimmed label raises txtCedulaEtiqueta_TextChanged if trimming
                ' changed it. That handler can then load a matching cedula through CargaCe before
                ' the save runs.
                txtCedulaEtiqueta.Text = Trim(txtCedulaEtiqueta.Text)
                ElectricalInstallationModule.GuardarDatosIER()
            Else
                MsgBox("No hay datos que guardar.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCapturaCroquis_Click(sender As Object, e As EventArgs) Handles btnCapturaCroquis.Click
        Try
            ProcessModule.Capturar_Croquis()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCuantificarAltura_Click(sender As Object, e As EventArgs) Handles btnCuantificarAltura.Click
        Try
            ' Trims the label before quantifying by height, with the same TextChanged side effect
            ' as in btnGuardar_Click.
            txtCedulaEtiqueta.Text = Trim(txtCedulaEtiqueta.Text)
            ElectricalInstallationModule.CuantificarAltura()
        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCedulaEliminar_Click(sender As Object, e As EventArgs) Handles btnCedulaEliminar.Click
        Try
            ' Deletes the cedula whose index is held in txtCedula1, but only when that count is
            ' above zero.
            If CDbl(txtCedula1.Text) > 0 Then
                ElectricalInstallationModule.EliminarCedula(CInt(txtCedula1.Text))
            Else
                MsgBox("No hay cedulas que eliminar")
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CommandButton3_Click(sender As Object, e As EventArgs) Handles CommandButton3.Click
        Try
            ' The checks run in order (a cedula exists, a cable code is present, a cable count is
            ' present), so only the first missing item is reported.
            If CDbl(txtCedula1.Text) = 0 Then
                MsgBox("No se ha creado niuna cedula")
            Else
                If txtCableCodigo.Text <> "" Then
                    If txtCableNum.Text <> "" Then
                        ElectricalInstallationModule.CrearCable()
                    Else
                        MsgBox("Falta numero de cables")
                    End If
                Else
                    MsgBox("Falta codigo para cable")
                End If
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CommandButton4_Click(sender As Object, e As EventArgs) Handles CommandButton4.Click
        Try
            ' The guard uses txtCable1, the cable count, not the cedula count.
            If CDbl(txtCable1.Text) > 0 Then
                ElectricalInstallationModule.EliminarCable()
            Else
                MsgBox("No hay cable que eliminar")
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCedulaEditar_Click(sender As Object, e As EventArgs) Handles btnCedulaEditar.Click
        Try
            ElectricalInstallationModule.EditarCedula()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CommandButton6_Click(sender As Object, e As EventArgs) Handles CommandButton6.Click
        Try
            ElectricalInstallationModule.EditarCable()
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Quantifies the current cedula on the sheet whose name is entered in txtHojaExcelLimpia. One
    ''' pass counts the visible sheets, and a second pass walks them, so the code can tell when it
    ''' has reached the last visible sheet.
    ''' </summary>
    Private Sub btnCuantificarPlanta_Click(sender As Object, e As EventArgs) Handles btnCuantificarPlanta.Click
        Try
            Dim i As Integer
            Dim hallada As Boolean = False
            Dim wsheet As Object
            Dim wb As Object

            ProcessModule.OptimizeCode()

            wb = ProcessModule.excelApp.ActiveWorkbook
            txtCedulaEtiqueta.Text = Trim(txtCedulaEtiqueta.Text)

            i = 0
            ' Counts only sheets that report Visible = True; hidden sheets are skipped in both
            ' passes.
            For Each wsheet In wb.Worksheets
                If wb.Sheets(wsheet.Name).Visible = True Then
                    i = i + 1
                End If
            Next

            For Each wsheet In wb.Worksheets
                If wb.Sheets(wsheet.Name).Visible = True Then
                    ' Selecting only visible sheets matters, because Excel cannot select a hidden
                    ' sheet. Once the loop ends, the last visible sheet is the one left selected.
                    wb.Sheets(wsheet.Name).Select()
                    ' After this decrement, i reaches 0 exactly on the last visible sheet.
                    ' Example: visible sheets A, B and C give i = 3, then 2, 1 and 0 as each is
                    ' visited.
                    i = i - 1

                    If wsheet.Name = txtHojaExcelLimpia.Text Then
                        hallada = True
                        ' Excel sheet names are unique within a workbook, so at most one sheet
                        ' matches, and SiguientePuntoIER runs at most once per click.
                        ElectricalInstallationModule.SiguientePuntoIER(txtCedulaEtiqueta.Text, CInt(txtCedulaConsecutivo.Text), ElectricalInstallationModule.ieArregloDat)
                        ' The String + Integer expression adds numerically under implicit
                        ' conversion; for example, "5" becomes 6, which is then stored back as
                        ' text.
                        txtCedulaConsecutivo.Text = txtCedulaConsecutivo.Text + 1
                    Else
                        'Le mostramos un mensaje de error si no hay una hoja bajo el nombre de hoja limpia en el campo
                        'txtHojaExcelLimpia
                        If i = 0 And Not hallada Then
                            ' This message appears only on the last visible sheet, and only when
                            ' no visible sheet before it was named as the field.
                            MsgBox("En el archivo de Excel no hay una hoja con el nombre " & vbNewLine &
                                    "indicado en el campo (Hoja de Excel limpia), cree" & vbNewLine &
                                    "una hoja limpia con el mismo nombre del campo.")
                        End If
                    End If
                End If
            Next

            ' Saves after quantifying only when at least one cedula exists.
            If CDbl(txtCedula1.Text) > 0 Then
                ElectricalInstallationModule.GuardarDatosIER()
            End If

            ProcessModule.DeOptimizeCode()

            ' Brings the Excel window to the front by matching its caption.
            AppActivate(ProcessModule.excelApp.Caption)

        Catch ex As Exception
            ' Repeats DeOptimizeCode here because the normal call above is skipped when the loop
            ' throws.
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnOcultar_Click(sender As Object, e As EventArgs) Handles btnOcultar.Click
        ' Hides the form instead of closing it, so its fields and helper window remain, and the
        ' Closed handler (with its save) does not run.
        Me.Hide()
    End Sub

    Private Sub btnCargar_Click(sender As Object, e As EventArgs) Handles btnCargar.Click
        Try
            ' Reloads the cables under the same flag guard as the Load handler.
            ElectricalInstallationModule.textChangedFromUser = False
            ElectricalInstallationModule.CargarCables()
            ElectricalInstallationModule.textChangedFromUser = True
        Catch ex As Exception
            ElectricalInstallationModule.textChangedFromUser = True
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the current cedula up, only when at least one exists; BtnCedulaDown_Click mirrors this
    ''' with BajaCe.
    ''' </summary>
    Private Sub BtnCedulaUp_Click(sender As Object, e As EventArgs) Handles BtnCedulaUp.Click
        Try
            If CDbl(txtCedula1.Text) > 0 Then
                ElectricalInstallationModule.SubeCe()
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnCedulaDown_Click(sender As Object, e As EventArgs) Handles BtnCedulaDown.Click
        Try
            If CDbl(txtCedula1.Text) > 0 Then
                ElectricalInstallationModule.BajaCe()
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the current cable up, guarded by txtCable1; btnCablesDown_Click mirrors this with
    ''' BajaCa.
    ''' </summary>
    Private Sub btnCablesUp_Click(sender As Object, e As EventArgs) Handles btnCablesUp.Click
        Try
            If CDbl(txtCable1.Text) > 0 Then
                ElectricalInstallationModule.SubeCa()
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCablesDown_Click(sender As Object, e As EventArgs) Handles btnCablesDown.Click
        Try
            If CDbl(txtCable1.Text) > 0 Then
                ElectricalInstallationModule.BajaCa()
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the reused helper window and then refreshes the cedula description, inside an
    ''' OptimizeCode/DeOptimizeCode bracket that the catch also closes.
    ''' </summary>
    Private Sub CeCodigo_MouseUp(sender As Object, e As MouseEventArgs) Handles txtCedulaCodigo.MouseUp
        Try
            ProcessModule.OptimizeCode()
            ShowAuxliarForm2()
            ElectricalInstallationModule.DesConcepto("e")
            ProcessModule.DeOptimizeCode()
        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub txtCedulaEtiqueta_TextChanged(sender As Object, e As EventArgs) Handles txtCedulaEtiqueta.TextChanged
        Try
            ' Ignores label changes made by code during loads (see the Load handler).
            If ElectricalInstallationModule.textChangedFromUser = False Then Return
            Dim nomCedula As String

            nomCedula = txtCedulaEtiqueta.Text
            ' With no cedula array loaded, there is nothing to match, and the inputs are left as
            ' they are.
            If ElectricalInstallationModule.arregloCe Is Nothing Then Return
            ' Cedula labels live in row 0 of arregloCe, one column per cedula, so the loop scans
            ' dimension 1 (the columns).
            For c = 0 To ElectricalInstallationModule.arregloCe.GetLength(1) - 1
                If nomCedula = ElectricalInstallationModule.arregloCe(0, c) Then
                    ' Converts the zero-based column to a one-based position. For example, a match
                    ' in column 2 sets txtCedula2 to 3, which CargaCe then loads.
                    txtCedula2.Text = c + 1
                    ElectricalInstallationModule.CargaCe()
                    Return
                End If
            Next

            'si no encuentra la cédula, carga la primer cedula
            InitialStateFormIE()

        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Runs only on a real close, not on btnOcultar's Hide, and saves only when at least one cedula
    ''' exists.
    ''' </summary>
    Private Sub FormInstalacionesElectricas_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Try
            If CDbl(txtCedula1.Text) > 0 Then
                ElectricalInstallationModule.GuardarDatosIER()
            End If
        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
