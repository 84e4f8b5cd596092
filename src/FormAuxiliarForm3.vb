' This form lets the user pick a feeder key from a combo box and copies the matching code into
' formIER.txtCableCodigo. The list used depends on the "P_Sel" cell on the "listas" sheet. Load
' fills the combo from a named range chosen by that value, and EnviarDatosCablesIE searches a
' matching column on "Listas". Both switch on the same three values, "D50", 101010201 and 122, so
' a new format has to be added in both places. Each workbook pass is wrapped in OptimizeCode and
' DeOptimizeCode.
Imports Microsoft.Office.Interop

Public Class FormAuxiliarForm3
    Private Sub FormAuxiliarForm3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.CenterToScreen()
            Me.FormBorderStyle = FormBorderStyle.Fixed3D

            ' The matching DeOptimizeCode call runs on both the success path and the error path,
            ' so the state set here is always reverted.
            ProcessModule.OptimizeCode()


            With ProcessModule.excelApp.ActiveWorkbook
                Dim A As String = .Sheets("listas").Range("P_Sel").Value
                ' If P_Sel matches no case, the title keeps its designer text and the combo stays
                ' empty.
                Select Case A
                    Case "D50" ' Formato formatB general
                        Me.Text = "Cables y Alimentadores UNIFORMAT"
                        ElectricalInstallationModule.PopulateComboBoxFromRange("CA", ComboBox1)
                    Case 101010201 'formatB general para GS
                        Me.Text = "Cables y Alimentadores GS"
                        ElectricalInstallationModule.PopulateComboBoxFromRange("CAS", ComboBox1)
                    Case 122 ' Formato formatB alterno para NDT
                        Me.Text = "Cables y Alimentadores NDT"
                        ElectricalInstallationModule.PopulateComboBoxFromRange("CAN", ComboBox1)
                End Select
            End With

            ' The suggestions come from the items just loaded, so they only work after
            ' PopulateComboBoxFromRange has filled the list.
            ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend ' Habilitar la función AutoComplete
            ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems ' Utilizar los elementos del ComboBox como fuente de AutoComplete
            ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown ' Establecer el estilo de desplegable en DropDown


            ProcessModule.DeOptimizeCode()
        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form without sending anything to formIER.
    ''' </summary>
    Private Sub CommandButton1_Click(sender As Object, e As EventArgs) Handles CommandButton1.Click
        Me.Close()
    End Sub


    Private Sub CommandButton2_Click(sender As Object, e As EventArgs) Handles CommandButton2.Click


    End Sub

    Public Sub EnviarDatosCablesIE()
        Try
            ProcessModule.OptimizeCode()

            Dim cel As Object = Nothing
            Dim Address As String
            Dim clave As String
            With ProcessModule.excelApp.ActiveWorkbook
                Dim hs As Object

                hs = .ActiveSheet
                Dim sname As String = hs.Name
                clave = ComboBox1.Text
                Dim A As String = .Sheets("listas").Range("P_Sel").Value
                Select Case A 'esta en D50 version antes de cero
                    Case "D50" ' Formato formatB general
                        ' The xlWhole option matches the whole cell text, so a partial key typed
                        ' in the combo is treated as not found. Each format searches its own fixed
                        ' column range, which must cover the same rows as the range used to fill
                        ' the combo.
                        cel = .Sheets("Listas").Range("AJ2:AJ131").Find(clave, LookIn:=Excel.XlFindLookIn.xlValues, Lookat:=Excel.XlLookAt.xlWhole)
                    Case 101010201 ' Formato formatB general
                        cel = .Sheets("Listas").Range("AV2:AV26").Find(clave, LookIn:=Excel.XlFindLookIn.xlValues, Lookat:=Excel.XlLookAt.xlWhole)
                    Case 122 ' Formato formatB alterno
                        cel = .Sheets("Listas").Range("BG2:BG155").Find(clave, LookIn:=Excel.XlFindLookIn.xlValues, Lookat:=Excel.XlLookAt.xlWhole)
                End Select

                If (Not cel Is Nothing) Then
                    Address = cel.Address
                    ' Excel cannot activate or select cells on a hidden sheet, so the sheet is
                    ' shown first and hidden again after the read.
                    .Sheets("Listas").Visible = True
                    .Sheets("listas").Activate
                    .Sheets("listas").Range(Address).Select
                    Dim fila As Excel.Range = .Sheets("listas").Range(Address)
                    ' The row offset is omitted and the column offset is 1, so the code is read
                    ' from the cell to the right of the key. For example, a key found in AJ5 gives
                    ' the value in AK5.
                    fila = fila.Offset(Type.Missing, 1)
                    ElectricalInstallationModule.formIER.txtCableCodigo.Text = fila.Value(Type.Missing)
                    .Sheets("Listas").Visible = False
                    ' Returns the user to the sheet that was active before the lookup, saved
                    ' earlier in sname.
                    .Sheets(sname).Activate
                    Me.Close()
                End If
                If (cel Is Nothing) Then
                    MsgBox("La clave del alimentador no existe en la lista", MsgBoxStyle.Critical, "Grupo CYBETRA")
                End If
                ' Returns focus to the combo so the user can correct the key after a failed
                ' lookup.
                ComboBox1.Select()

            End With
            ProcessModule.DeOptimizeCode()

        Catch ex As Exception
            ProcessModule.DeOptimizeCode()
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ComboBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox1.KeyDown
        Try
            ' Enter is the only way the lookup is triggered from this form.
            If e.KeyCode = Keys.Enter Then
                EnviarDatosCablesIE()
            End If

        Catch ex As Exception
            Logger.LogError(ex, "Cuantificador - Error desconocido (!)")
            MessageBox.Show("Se ha producido un error desconocido, puede encontrar más información en los logs del sistema.", "Error desconocido (!)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
