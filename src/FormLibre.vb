Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles
Imports Excel = Microsoft.Office.Interop.Excel

Public Class FormLibre

    ''' <summary>
    ''' Color is a structure, so Nothing gives its default value, which equals Color.Empty. The
    ''' check before measuring relies on this. The field is Shared, so the chosen colour survives
    ''' hiding and reopening the form and carries over to the next prefix.
    ''' </summary>
    Private Shared selectedColor As Color = Nothing
    ''' <summary>
    ''' Shared list that holds at most one entry per prefix, because SaveQuantifiersData updates the
    ''' first match and exits.
    ''' </summary>
    Private Shared quantifiers As New List(Of QuantifierData)

    Private Sub FormLibre_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ExcelFormHelper.ShowOverExcel(Me)
            Me.FormBorderStyle = FormBorderStyle.Fixed3D

            'Agrregando Items a el Combo Box Numero de Elementos
            CmbNoElementos.Items.AddRange(New String() {"Unico", "Varios"})
            'Setting Item Default in Combo Box Numero de Elementos
            CmbNoElementos.SelectedItem = "Unico"

            'Agrregando Items a el Combo Box Cuantificador
            CmbCuantificar.Items.AddRange(New String() {"Longitud", "Superficie", "Piezas"})
            'Setting Item Default in Combo Box Cuantificador
            CmbCuantificar.SelectedItem = "Longitud"

            'Agrregando Items a el Combo Box precisión
            CmbPrecision.Items.AddRange(New String() {"0", "0.00", "0.000"})
            'Setting Item Default in Combo Box precisión
            CmbPrecision.SelectedItem = "0.00"

            'Set ComboBox Etiquetas Settings
            CmbEtiqueta.AutoCompleteMode = AutoCompleteMode.Append
            ' Autocomplete then offers only the prefixes loaded from the sheet, replacing the
            ' designer's CustomSource setting.
            CmbEtiqueta.AutoCompleteSource = AutoCompleteSource.ListItems

            TxtTamanoEtiqueta.Text = "1"
            TxtConsecutivo.Text = "1"
            TxtEscalaDWG.Text = "1"

            Call CargarEtiquetas()
            InitializeFormLibreReference()

        Catch ex As Exception
            ' Registrar el error y mostrar un mensaje de error si es necesario
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub CmbCuantificar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbCuantificar.SelectedIndexChanged

        ' Verificar si el valor seleccionado en CmbCuantificar es "Piezas"
        If CmbCuantificar.SelectedItem.ToString() = "Piezas" Then
            ' Pieces are whole counts. This runs on every type change, including when a saved type
            ' is restored, so it overrides a precision picked by hand.
            CmbPrecision.SelectedItem = "0"
        Else
            CmbPrecision.SelectedItem = "0.00"
        End If

    End Sub
    Private Sub BtnCuantificadorLibreColorSelect_click(sender As Object, e As EventArgs) Handles btnCuantificadorLibreColorSelect.Click

        Dim colorDialog As New ColorDialog()

        If colorDialog.ShowDialog() = DialogResult.OK Then
            selectedColor = colorDialog.Color
            btnCuantificadorLibreColorSelect.BackColor = selectedColor
        End If
    End Sub
    Private Sub BtnCuantificar_Click(sender As Object, e As EventArgs) Handles BtnCuantificar.Click
        Dim ErrorString As String

        Try
            ErrorString = String.Empty

            ' Assigning Text raises TextChanged when trimming changes it. For a prefix not yet
            ' saved, that resets the measure type to Longitud before SaveQuantifiersData reads it.
            CmbEtiqueta.Text = Trim(CmbEtiqueta.Text)

            ' Runs before validation, so an entry is stored or updated even when the checks below
            ' reject the input.
            Call SaveQuantifiersData()

            If (String.IsNullOrWhiteSpace(CmbEtiqueta.Text)) Then
                ErrorString = ErrorString & "Coloque un Prefijo de Etiqueta." & vbCrLf
            End If

            If (CmbEtiqueta.Text.Length > 10) Then
                ErrorString = ErrorString & "La etiqueta no debe de exceder de diez caracteres." & vbCrLf
            End If

            ' IsNumeric accepts decimals, and CInt below uses banker's rounding: "2.5" becomes 2
            ' and "3.5" becomes 4. A value beyond the Integer range passes here but fails in CInt.
            If (Not IsNumeric(TxtConsecutivo.Text)) Then
                ErrorString = ErrorString & "Debe de ser un valor numérico en Secuencial." & vbCrLf
            End If

            If (Not IsNumeric(TxtTamanoEtiqueta.Text)) Then
                ErrorString = ErrorString & "Debe de ser un valor numérico en Tamaño de Fuente." & vbCrLf
            End If

            If selectedColor = Color.Empty Then
                ErrorString = ErrorString & "Debe seleccionar un color." & vbCrLf
            End If

            If (Not String.IsNullOrEmpty(ErrorString)) Then
                MessageBox.Show(ErrorString, "Grupo CYBETRA", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ' Exit Sub leaves the method at once, so Excel is not re-activated when validation
                ' fails.
                Exit Sub
            End If

            Me.Hide()

            ' New Double(3) creates four elements, indices 0 to 3, all zero.
            Dim Bordes As Double() = New Double(3) {}
            ' If neither option is selected, nothing is measured but the form stays hidden.
            If CmbNoElementos.SelectedItem IsNot Nothing AndAlso CmbNoElementos.SelectedItem.ToString() = "Unico" Then
                CuantificaLibreUno(CmbEtiqueta.Text, CInt(TxtConsecutivo.Text), Bordes, selectedColor)
            ElseIf CmbNoElementos.SelectedItem IsNot Nothing AndAlso CmbNoElementos.SelectedItem.ToString() = "Varios" Then
                CuantificaLibreVar(CmbEtiqueta.Text, CInt(TxtConsecutivo.Text), Bordes, selectedColor)
            End If

        Catch ex As Exception
            ' Registrar el error y mostrar un mensaje de error si es necesario
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Both titles share one Try, so a failure on the first skips the second. Errors here are
        ' ignored.
        Try
            AppActivate("Microsoft Excel")
            AppActivate("Excel")
        Catch e2 As Exception
        End Try

    End Sub


    Private Sub CmbEtiqueta_TextChanged(sender As Object, e As EventArgs) Handles CmbEtiqueta.TextChanged

        Try

            CargarSecuencial()

            Dim selectedLabel As String = CmbEtiqueta.Text

            btnCuantificadorLibreColorSelect.BackColor = Color.Transparent
            ' These defaults stay unless the prefix has a saved entry. selectedColor itself is not
            ' reset, so the previous colour still passes validation.
            CmbCuantificar.Text = "Longitud"

            ' No Exit For is needed, because the list never holds two entries for one prefix.
            For Each quantifier As QuantifierData In quantifiers
                If selectedLabel = quantifier.PrefixLabel Then
                    ' The prefix is already saved, so display the corresponding configuration
                    selectedColor = quantifier.SelectedColor
                    btnCuantificadorLibreColorSelect.BackColor = selectedColor
                    CmbCuantificar.Text = quantifier.QuantifierType
                End If
            Next

        Catch ex As Exception
            ' Registrar el error y mostrar un mensaje de error si es necesario
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub CmbEtiqueta_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbEtiqueta.SelectedIndexChanged

        Dim selectedItem As String = CStr(CmbEtiqueta.SelectedItem)

        For Each quantifier As QuantifierData In quantifiers
            If selectedItem = quantifier.PrefixLabel Then
                ' The item is already saved, so display the corresponding configuration
                selectedColor = quantifier.SelectedColor
                btnCuantificadorLibreColorSelect.BackColor = selectedColor
                CmbCuantificar.Text = quantifier.QuantifierType
            End If
        Next

        CargarSecuencial()

    End Sub
    Sub CargarEtiquetas()
        'Load Labels in ComboBox

        CmbEtiqueta.Items.Clear()
        ' Only column D is read. Rows count only inside the listed 46-row bands, each starting 62
        ' rows after the previous one, up to row 622.
        Dim lRow As Integer = 21 ' Starting row

        Do
            If Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Cells(lRow, 4).Value IsNot Nothing AndAlso
               Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Cells(lRow, 4).Value.ToString() <> "" AndAlso
               (lRow >= 19 AndAlso lRow <= 64 OrElse
                lRow >= 81 AndAlso lRow <= 126 OrElse
                lRow >= 143 AndAlso lRow <= 188 OrElse
                lRow >= 205 AndAlso lRow <= 250 OrElse
                lRow >= 267 AndAlso lRow <= 312 OrElse
                lRow >= 329 AndAlso lRow <= 374 OrElse
                lRow >= 391 AndAlso lRow <= 436 OrElse
                lRow >= 453 AndAlso lRow <= 498 OrElse
                lRow >= 515 AndAlso lRow <= 560 OrElse
                lRow >= 577 AndAlso lRow <= 622) Then

                Dim LongSelection As String = Globals.ThisAddIn.Application.ActiveWorkbook.ActiveSheet.Cells(lRow, 4).Value.ToString()
                Dim FormattedLabel As String
                If InStr(LongSelection, "-") = 0 Then
                    FormattedLabel = LongSelection
                Else
                    ' InStrRev is 1-based and finds the last "-", the one before the number, so
                    ' "ABC-12" gives 4 and Substring(0, 3) gives "ABC", and "A-B-3" gives "A-B". A
                    ' value whose only "-" comes first, such as "-5", yields an empty prefix.
                    FormattedLabel = LongSelection.Substring(0, InStrRev(LongSelection, "-") - 1)
                End If
                ' Items.Contains compares strings exactly, so prefixes differing only in case are
                ' listed separately.
                If Not CmbEtiqueta.Items.Contains(FormattedLabel) Then
                    CmbEtiqueta.Items.Add(FormattedLabel)
                End If
            End If
            lRow += 1
        Loop While lRow <= 622

        DeOptimizeCode()

    End Sub
    Sub SaveQuantifiersData()
        Dim selectedLabel As String = CmbEtiqueta.Text

        ' Check if the selected prefix is already saved in the list of quantifiers
        For Each quantifier As QuantifierData In quantifiers
            If selectedLabel = quantifier.PrefixLabel Then
                ' The prefix is already saved, so update the corresponding configuration
                quantifier.ConsecutiveNumber = TxtConsecutivo.Text
                quantifier.SelectedColor = selectedColor
                quantifier.QuantifierType = CmbCuantificar.Text
                Exit Sub
            End If
        Next

        ' The prefix is new, so create a new QuantifierData object and add it to the list
        Dim newQuantifier As New QuantifierData()
        newQuantifier.PrefixLabel = selectedLabel
        newQuantifier.QuantifierType = CmbCuantificar.Text
        newQuantifier.SelectedColor = selectedColor
        newQuantifier.ConsecutiveNumber = TxtConsecutivo.Text
        quantifiers.Add(newQuantifier)
    End Sub
    Private Sub BtnCroquis_Click(sender As Object, e As EventArgs) Handles BtnCroquis.Click

        Try
            Capturar_Croquis()

        Catch ex As Exception
            ' Registrar el error y mostrar un mensaje de error si es necesario
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub BtnOcultar_Click(sender As Object, e As EventArgs) Handles BtnOcultar.Click

        Try
            Me.Hide()
        Catch ex As Exception
            ' Registrar el error y mostrar un mensaje de error si es necesario
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub CmbNoElementos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbNoElementos.SelectedIndexChanged
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
