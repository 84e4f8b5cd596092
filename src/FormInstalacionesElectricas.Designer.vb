<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInstalacionesElectricas
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInstalacionesElectricas))
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.GroupBoxCedulas = New System.Windows.Forms.GroupBox
        Me.btnCedulaColor = New System.Windows.Forms.Button
        Me.BtnCedulaUp = New System.Windows.Forms.Button
        Me.BtnCedulaDown = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Etiqueta = New System.Windows.Forms.Label
        Me.btnCedulaEliminar = New System.Windows.Forms.Button
        Me.btnCedulaEditar = New System.Windows.Forms.Button
        Me.btnCedulaCrear = New System.Windows.Forms.Button
        Me.txtCedulaCodigo = New System.Windows.Forms.TextBox
        Me.txtCedulaConsecutivo = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtCedulaEtiqueta = New System.Windows.Forms.TextBox
        Me.txtCedula2 = New System.Windows.Forms.TextBox
        Me.txtCedula1 = New System.Windows.Forms.TextBox
        Me.GroupBoxCables = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnCablesUp = New System.Windows.Forms.Button
        Me.btnCablesDown = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.CommandButton4 = New System.Windows.Forms.Button
        Me.txtCablesCoca = New System.Windows.Forms.TextBox
        Me.txtCableNum = New System.Windows.Forms.TextBox
        Me.CommandButton6 = New System.Windows.Forms.Button
        Me.txtCableCodigo = New System.Windows.Forms.TextBox
        Me.txtCable2 = New System.Windows.Forms.TextBox
        Me.CommandButton3 = New System.Windows.Forms.Button
        Me.txtCable1 = New System.Windows.Forms.TextBox
        Me.lblDescripcion = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtAlturaTuberia = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtTamañoEtiqueta = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtFactorDeEscala = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtHojaExcelLimpia = New System.Windows.Forms.TextBox
        Me.CmbCuantificar = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnCargar = New System.Windows.Forms.Button
        Me.btnGuardar = New System.Windows.Forms.Button
        Me.btnCuantificarPlanta = New System.Windows.Forms.Button
        Me.btnCapturaCroquis = New System.Windows.Forms.Button
        Me.btnOcultar = New System.Windows.Forms.Button
        Me.btnCuantificarAltura = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBoxCedulas.SuspendLayout()
        Me.GroupBoxCables.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxCedulas
        '
        Me.GroupBoxCedulas.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCedulas.Controls.Add(Me.btnCedulaColor)
        Me.GroupBoxCedulas.Controls.Add(Me.BtnCedulaUp)
        Me.GroupBoxCedulas.Controls.Add(Me.BtnCedulaDown)
        Me.GroupBoxCedulas.Controls.Add(Me.Label2)
        Me.GroupBoxCedulas.Controls.Add(Me.Label1)
        Me.GroupBoxCedulas.Controls.Add(Me.Etiqueta)
        Me.GroupBoxCedulas.Controls.Add(Me.btnCedulaEliminar)
        Me.GroupBoxCedulas.Controls.Add(Me.btnCedulaEditar)
        Me.GroupBoxCedulas.Controls.Add(Me.btnCedulaCrear)
        Me.GroupBoxCedulas.Controls.Add(Me.txtCedulaCodigo)
        Me.GroupBoxCedulas.Controls.Add(Me.txtCedulaConsecutivo)
        Me.GroupBoxCedulas.Controls.Add(Me.Label19)
        Me.GroupBoxCedulas.Controls.Add(Me.txtCedulaEtiqueta)
        Me.GroupBoxCedulas.Controls.Add(Me.txtCedula2)
        Me.GroupBoxCedulas.Controls.Add(Me.txtCedula1)
        Me.GroupBoxCedulas.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxCedulas.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBoxCedulas.Location = New System.Drawing.Point(12, 53)
        Me.GroupBoxCedulas.Name = "GroupBoxCedulas"
        Me.GroupBoxCedulas.Size = New System.Drawing.Size(643, 121)
        Me.GroupBoxCedulas.TabIndex = 0
        Me.GroupBoxCedulas.TabStop = False
        Me.GroupBoxCedulas.Text = "Cédulas"
        '
        'btnCedulaColor
        '
        Me.btnCedulaColor.Location = New System.Drawing.Point(437, 62)
        Me.btnCedulaColor.Name = "btnCedulaColor"
        Me.btnCedulaColor.Size = New System.Drawing.Size(105, 25)
        Me.btnCedulaColor.TabIndex = 70
        Me.btnCedulaColor.Text = "..."
        Me.btnCedulaColor.UseVisualStyleBackColor = True
        '
        'BtnCedulaUp
        '
        Me.BtnCedulaUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCedulaUp.Location = New System.Drawing.Point(60, 35)
        Me.BtnCedulaUp.Name = "BtnCedulaUp"
        Me.BtnCedulaUp.Size = New System.Drawing.Size(35, 25)
        Me.BtnCedulaUp.TabIndex = 55
        Me.BtnCedulaUp.Text = "▲"
        Me.BtnCedulaUp.UseVisualStyleBackColor = True
        '
        'BtnCedulaDown
        '
        Me.BtnCedulaDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCedulaDown.Location = New System.Drawing.Point(60, 63)
        Me.BtnCedulaDown.Name = "BtnCedulaDown"
        Me.BtnCedulaDown.Size = New System.Drawing.Size(35, 25)
        Me.BtnCedulaDown.TabIndex = 54
        Me.BtnCedulaDown.Text = "▼"
        Me.BtnCedulaDown.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.Location = New System.Drawing.Point(333, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Código"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Location = New System.Drawing.Point(226, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Consecutivo"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Etiqueta
        '
        Me.Etiqueta.AutoSize = True
        Me.Etiqueta.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Etiqueta.Location = New System.Drawing.Point(138, 38)
        Me.Etiqueta.Name = "Etiqueta"
        Me.Etiqueta.Size = New System.Drawing.Size(55, 17)
        Me.Etiqueta.TabIndex = 9
        Me.Etiqueta.Text = "Etiqueta"
        '
        'btnCedulaEliminar
        '
        Me.btnCedulaEliminar.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCedulaEliminar.FlatAppearance.BorderSize = 0
        Me.btnCedulaEliminar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCedulaEliminar.ForeColor = System.Drawing.Color.White
        Me.btnCedulaEliminar.Location = New System.Drawing.Point(557, 86)
        Me.btnCedulaEliminar.Name = "btnCedulaEliminar"
        Me.btnCedulaEliminar.Size = New System.Drawing.Size(75, 29)
        Me.btnCedulaEliminar.TabIndex = 8
        Me.btnCedulaEliminar.Text = "Eliminar"
        Me.btnCedulaEliminar.UseVisualStyleBackColor = False
        '
        'btnCedulaEditar
        '
        Me.btnCedulaEditar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.btnCedulaEditar.FlatAppearance.BorderSize = 0
        Me.btnCedulaEditar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCedulaEditar.ForeColor = System.Drawing.Color.White
        Me.btnCedulaEditar.Location = New System.Drawing.Point(557, 51)
        Me.btnCedulaEditar.Name = "btnCedulaEditar"
        Me.btnCedulaEditar.Size = New System.Drawing.Size(75, 29)
        Me.btnCedulaEditar.TabIndex = 7
        Me.btnCedulaEditar.Text = "Editar"
        Me.btnCedulaEditar.UseVisualStyleBackColor = False
        '
        'btnCedulaCrear
        '
        Me.btnCedulaCrear.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.btnCedulaCrear.FlatAppearance.BorderSize = 0
        Me.btnCedulaCrear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCedulaCrear.ForeColor = System.Drawing.Color.White
        Me.btnCedulaCrear.Location = New System.Drawing.Point(557, 16)
        Me.btnCedulaCrear.Name = "btnCedulaCrear"
        Me.btnCedulaCrear.Size = New System.Drawing.Size(75, 29)
        Me.btnCedulaCrear.TabIndex = 6
        Me.btnCedulaCrear.Text = "Crear"
        Me.btnCedulaCrear.UseVisualStyleBackColor = False
        '
        'txtCedulaCodigo
        '
        Me.txtCedulaCodigo.Location = New System.Drawing.Point(308, 63)
        Me.txtCedulaCodigo.Name = "txtCedulaCodigo"
        Me.txtCedulaCodigo.Size = New System.Drawing.Size(117, 25)
        Me.txtCedulaCodigo.TabIndex = 4
        Me.txtCedulaCodigo.Text = "-"
        '
        'txtCedulaConsecutivo
        '
        Me.txtCedulaConsecutivo.Location = New System.Drawing.Point(237, 63)
        Me.txtCedulaConsecutivo.Name = "txtCedulaConsecutivo"
        Me.txtCedulaConsecutivo.Size = New System.Drawing.Size(59, 25)
        Me.txtCedulaConsecutivo.TabIndex = 3
        Me.txtCedulaConsecutivo.Text = "1"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(465, 38)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(40, 17)
        Me.Label19.TabIndex = 69
        Me.Label19.Text = "Color"
        '
        'txtCedulaEtiqueta
        '
        Me.txtCedulaEtiqueta.Location = New System.Drawing.Point(113, 63)
        Me.txtCedulaEtiqueta.Name = "txtCedulaEtiqueta"
        Me.txtCedulaEtiqueta.Size = New System.Drawing.Size(112, 25)
        Me.txtCedulaEtiqueta.TabIndex = 2
        '
        'txtCedula2
        '
        Me.txtCedula2.Enabled = False
        Me.txtCedula2.Location = New System.Drawing.Point(8, 63)
        Me.txtCedula2.Name = "txtCedula2"
        Me.txtCedula2.Size = New System.Drawing.Size(46, 25)
        Me.txtCedula2.TabIndex = 1
        Me.txtCedula2.Text = "0"
        '
        'txtCedula1
        '
        Me.txtCedula1.Enabled = False
        Me.txtCedula1.Location = New System.Drawing.Point(8, 35)
        Me.txtCedula1.Name = "txtCedula1"
        Me.txtCedula1.Size = New System.Drawing.Size(46, 25)
        Me.txtCedula1.TabIndex = 0
        Me.txtCedula1.Text = "0"
        '
        'GroupBoxCables
        '
        Me.GroupBoxCables.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxCables.Controls.Add(Me.Label5)
        Me.GroupBoxCables.Controls.Add(Me.Label4)
        Me.GroupBoxCables.Controls.Add(Me.btnCablesUp)
        Me.GroupBoxCables.Controls.Add(Me.btnCablesDown)
        Me.GroupBoxCables.Controls.Add(Me.Label3)
        Me.GroupBoxCables.Controls.Add(Me.CommandButton4)
        Me.GroupBoxCables.Controls.Add(Me.txtCablesCoca)
        Me.GroupBoxCables.Controls.Add(Me.txtCableNum)
        Me.GroupBoxCables.Controls.Add(Me.CommandButton6)
        Me.GroupBoxCables.Controls.Add(Me.txtCableCodigo)
        Me.GroupBoxCables.Controls.Add(Me.txtCable2)
        Me.GroupBoxCables.Controls.Add(Me.CommandButton3)
        Me.GroupBoxCables.Controls.Add(Me.txtCable1)
        Me.GroupBoxCables.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxCables.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBoxCables.Location = New System.Drawing.Point(12, 180)
        Me.GroupBoxCables.Name = "GroupBoxCables"
        Me.GroupBoxCables.Size = New System.Drawing.Size(643, 121)
        Me.GroupBoxCables.TabIndex = 56
        Me.GroupBoxCables.TabStop = False
        Me.GroupBoxCables.Text = "Cables"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(419, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(37, 17)
        Me.Label5.TabIndex = 57
        Me.Label5.Text = "Coca"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(257, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 17)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "Núm. de Cables"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCablesUp
        '
        Me.btnCablesUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCablesUp.Location = New System.Drawing.Point(64, 41)
        Me.btnCablesUp.Name = "btnCablesUp"
        Me.btnCablesUp.Size = New System.Drawing.Size(35, 25)
        Me.btnCablesUp.TabIndex = 55
        Me.btnCablesUp.Text = "▲"
        Me.btnCablesUp.UseVisualStyleBackColor = True
        '
        'btnCablesDown
        '
        Me.btnCablesDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCablesDown.Location = New System.Drawing.Point(64, 69)
        Me.btnCablesDown.Name = "btnCablesDown"
        Me.btnCablesDown.Size = New System.Drawing.Size(35, 25)
        Me.btnCablesDown.TabIndex = 54
        Me.btnCablesDown.Text = "▼"
        Me.btnCablesDown.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(140, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Código"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CommandButton4
        '
        Me.CommandButton4.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.CommandButton4.FlatAppearance.BorderSize = 0
        Me.CommandButton4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CommandButton4.ForeColor = System.Drawing.Color.White
        Me.CommandButton4.Location = New System.Drawing.Point(557, 86)
        Me.CommandButton4.Name = "CommandButton4"
        Me.CommandButton4.Size = New System.Drawing.Size(75, 29)
        Me.CommandButton4.TabIndex = 8
        Me.CommandButton4.Text = "Eliminar"
        Me.CommandButton4.UseVisualStyleBackColor = False
        '
        'txtCablesCoca
        '
        Me.txtCablesCoca.Location = New System.Drawing.Point(381, 69)
        Me.txtCablesCoca.Name = "txtCablesCoca"
        Me.txtCablesCoca.Size = New System.Drawing.Size(122, 25)
        Me.txtCablesCoca.TabIndex = 4
        Me.txtCablesCoca.Text = "-"
        '
        'txtCableNum
        '
        Me.txtCableNum.Location = New System.Drawing.Point(247, 69)
        Me.txtCableNum.Name = "txtCableNum"
        Me.txtCableNum.Size = New System.Drawing.Size(122, 25)
        Me.txtCableNum.TabIndex = 3
        '
        'CommandButton6
        '
        Me.CommandButton6.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.CommandButton6.FlatAppearance.BorderSize = 0
        Me.CommandButton6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CommandButton6.ForeColor = System.Drawing.Color.White
        Me.CommandButton6.Location = New System.Drawing.Point(557, 51)
        Me.CommandButton6.Name = "CommandButton6"
        Me.CommandButton6.Size = New System.Drawing.Size(75, 29)
        Me.CommandButton6.TabIndex = 7
        Me.CommandButton6.Text = "Editar"
        Me.CommandButton6.UseVisualStyleBackColor = False
        '
        'txtCableCodigo
        '
        Me.txtCableCodigo.Location = New System.Drawing.Point(113, 69)
        Me.txtCableCodigo.Name = "txtCableCodigo"
        Me.txtCableCodigo.Size = New System.Drawing.Size(122, 25)
        Me.txtCableCodigo.TabIndex = 2
        '
        'txtCable2
        '
        Me.txtCable2.Enabled = False
        Me.txtCable2.Location = New System.Drawing.Point(12, 69)
        Me.txtCable2.Name = "txtCable2"
        Me.txtCable2.Size = New System.Drawing.Size(46, 25)
        Me.txtCable2.TabIndex = 1
        Me.txtCable2.Text = "0"
        '
        'CommandButton3
        '
        Me.CommandButton3.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.CommandButton3.FlatAppearance.BorderSize = 0
        Me.CommandButton3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CommandButton3.ForeColor = System.Drawing.Color.White
        Me.CommandButton3.Location = New System.Drawing.Point(557, 16)
        Me.CommandButton3.Name = "CommandButton3"
        Me.CommandButton3.Size = New System.Drawing.Size(75, 29)
        Me.CommandButton3.TabIndex = 6
        Me.CommandButton3.Text = "Crear"
        Me.CommandButton3.UseVisualStyleBackColor = False
        '
        'txtCable1
        '
        Me.txtCable1.Enabled = False
        Me.txtCable1.Location = New System.Drawing.Point(12, 41)
        Me.txtCable1.Name = "txtCable1"
        Me.txtCable1.Size = New System.Drawing.Size(46, 25)
        Me.txtCable1.TabIndex = 0
        Me.txtCable1.Text = "0"
        '
        'lblDescripcion
        '
        Me.lblDescripcion.AutoSize = True
        Me.lblDescripcion.BackColor = System.Drawing.Color.White
        Me.lblDescripcion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDescripcion.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescripcion.Location = New System.Drawing.Point(11, 21)
        Me.lblDescripcion.MaximumSize = New System.Drawing.Size(615, 100)
        Me.lblDescripcion.MinimumSize = New System.Drawing.Size(615, 100)
        Me.lblDescripcion.Name = "lblDescripcion"
        Me.lblDescripcion.Size = New System.Drawing.Size(615, 100)
        Me.lblDescripcion.TabIndex = 57
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(143, 17)
        Me.Label6.TabIndex = 59
        Me.Label6.Text = "Altura de la tuberia (m)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAlturaTuberia
        '
        Me.txtAlturaTuberia.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAlturaTuberia.Location = New System.Drawing.Point(15, 43)
        Me.txtAlturaTuberia.Name = "txtAlturaTuberia"
        Me.txtAlturaTuberia.Size = New System.Drawing.Size(120, 25)
        Me.txtAlturaTuberia.TabIndex = 58
        Me.txtAlturaTuberia.Text = "2.00"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 17)
        Me.Label7.TabIndex = 61
        Me.Label7.Text = "Tamaño de Etiqueta"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTamañoEtiqueta
        '
        Me.txtTamañoEtiqueta.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTamañoEtiqueta.Location = New System.Drawing.Point(15, 91)
        Me.txtTamañoEtiqueta.Name = "txtTamañoEtiqueta"
        Me.txtTamañoEtiqueta.Size = New System.Drawing.Size(120, 25)
        Me.txtTamañoEtiqueta.TabIndex = 60
        Me.txtTamañoEtiqueta.Text = "1"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 122)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 17)
        Me.Label8.TabIndex = 63
        Me.Label8.Text = "Factor de escala"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFactorDeEscala
        '
        Me.txtFactorDeEscala.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFactorDeEscala.Location = New System.Drawing.Point(15, 140)
        Me.txtFactorDeEscala.Name = "txtFactorDeEscala"
        Me.txtFactorDeEscala.Size = New System.Drawing.Size(120, 25)
        Me.txtFactorDeEscala.TabIndex = 62
        Me.txtFactorDeEscala.Text = "1"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(163, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(126, 17)
        Me.Label9.TabIndex = 65
        Me.Label9.Text = "Hoja de Excel limpia"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHojaExcelLimpia
        '
        Me.txtHojaExcelLimpia.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHojaExcelLimpia.Location = New System.Drawing.Point(166, 42)
        Me.txtHojaExcelLimpia.Name = "txtHojaExcelLimpia"
        Me.txtHojaExcelLimpia.Size = New System.Drawing.Size(120, 25)
        Me.txtHojaExcelLimpia.TabIndex = 64
        Me.txtHojaExcelLimpia.Text = "X"
        '
        'CmbCuantificar
        '
        Me.CmbCuantificar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmbCuantificar.FormattingEnabled = True
        Me.CmbCuantificar.Location = New System.Drawing.Point(166, 90)
        Me.CmbCuantificar.Name = "CmbCuantificar"
        Me.CmbCuantificar.Size = New System.Drawing.Size(120, 25)
        Me.CmbCuantificar.TabIndex = 67
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(180, 70)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 17)
        Me.Label10.TabIndex = 66
        Me.Label10.Text = "Cuantificar"
        '
        'btnCargar
        '
        Me.btnCargar.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCargar.FlatAppearance.BorderSize = 0
        Me.btnCargar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCargar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCargar.ForeColor = System.Drawing.Color.White
        Me.btnCargar.Location = New System.Drawing.Point(15, 141)
        Me.btnCargar.Name = "btnCargar"
        Me.btnCargar.Size = New System.Drawing.Size(140, 50)
        Me.btnCargar.TabIndex = 70
        Me.btnCargar.Text = "Cargar"
        Me.btnCargar.UseVisualStyleBackColor = False
        '
        'btnGuardar
        '
        Me.btnGuardar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.btnGuardar.FlatAppearance.BorderSize = 0
        Me.btnGuardar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGuardar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGuardar.ForeColor = System.Drawing.Color.White
        Me.btnGuardar.Location = New System.Drawing.Point(15, 82)
        Me.btnGuardar.Name = "btnGuardar"
        Me.btnGuardar.Size = New System.Drawing.Size(140, 50)
        Me.btnGuardar.TabIndex = 69
        Me.btnGuardar.Text = "Guardar"
        Me.btnGuardar.UseVisualStyleBackColor = False
        '
        'btnCuantificarPlanta
        '
        Me.btnCuantificarPlanta.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.btnCuantificarPlanta.FlatAppearance.BorderSize = 0
        Me.btnCuantificarPlanta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCuantificarPlanta.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCuantificarPlanta.ForeColor = System.Drawing.Color.White
        Me.btnCuantificarPlanta.Location = New System.Drawing.Point(15, 23)
        Me.btnCuantificarPlanta.Name = "btnCuantificarPlanta"
        Me.btnCuantificarPlanta.Size = New System.Drawing.Size(140, 50)
        Me.btnCuantificarPlanta.TabIndex = 68
        Me.btnCuantificarPlanta.Text = "Cuantificar Planta"
        Me.btnCuantificarPlanta.UseVisualStyleBackColor = False
        '
        'btnCapturaCroquis
        '
        Me.btnCapturaCroquis.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.btnCapturaCroquis.FlatAppearance.BorderSize = 0
        Me.btnCapturaCroquis.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCapturaCroquis.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCapturaCroquis.ForeColor = System.Drawing.Color.White
        Me.btnCapturaCroquis.Location = New System.Drawing.Point(166, 141)
        Me.btnCapturaCroquis.Name = "btnCapturaCroquis"
        Me.btnCapturaCroquis.Size = New System.Drawing.Size(140, 50)
        Me.btnCapturaCroquis.TabIndex = 73
        Me.btnCapturaCroquis.Text = "Captura Croquis"
        Me.btnCapturaCroquis.UseVisualStyleBackColor = False
        '
        'btnOcultar
        '
        Me.btnOcultar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.btnOcultar.FlatAppearance.BorderSize = 0
        Me.btnOcultar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOcultar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOcultar.ForeColor = System.Drawing.Color.White
        Me.btnOcultar.Location = New System.Drawing.Point(166, 82)
        Me.btnOcultar.Name = "btnOcultar"
        Me.btnOcultar.Size = New System.Drawing.Size(140, 50)
        Me.btnOcultar.TabIndex = 72
        Me.btnOcultar.Text = "Ocultar"
        Me.btnOcultar.UseVisualStyleBackColor = False
        '
        'btnCuantificarAltura
        '
        Me.btnCuantificarAltura.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.btnCuantificarAltura.FlatAppearance.BorderSize = 0
        Me.btnCuantificarAltura.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCuantificarAltura.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCuantificarAltura.ForeColor = System.Drawing.Color.White
        Me.btnCuantificarAltura.Location = New System.Drawing.Point(166, 23)
        Me.btnCuantificarAltura.Name = "btnCuantificarAltura"
        Me.btnCuantificarAltura.Size = New System.Drawing.Size(140, 50)
        Me.btnCuantificarAltura.TabIndex = 71
        Me.btnCuantificarAltura.Text = "Cuantificar Altura"
        Me.btnCuantificarAltura.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(12, 30)
        Me.Label13.MaximumSize = New System.Drawing.Size(0, 2)
        Me.Label13.MinimumSize = New System.Drawing.Size(395, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(395, 2)
        Me.Label13.TabIndex = 80
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label14.Location = New System.Drawing.Point(8, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(418, 21)
        Me.Label14.TabIndex = 79
        Me.Label14.Text = "Parámetros - Cuantificador de Instalaciones Eléctricas"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.lblDescripcion)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox1.Location = New System.Drawing.Point(15, 307)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(640, 135)
        Me.GroupBox1.TabIndex = 81
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Descripción"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.CmbCuantificar)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtAlturaTuberia)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtTamañoEtiqueta)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtFactorDeEscala)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtHojaExcelLimpia)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox2.Location = New System.Drawing.Point(668, 53)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 178)
        Me.GroupBox2.TabIndex = 82
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.btnCuantificarPlanta)
        Me.GroupBox3.Controls.Add(Me.btnGuardar)
        Me.GroupBox3.Controls.Add(Me.btnCargar)
        Me.GroupBox3.Controls.Add(Me.btnCuantificarAltura)
        Me.GroupBox3.Controls.Add(Me.btnOcultar)
        Me.GroupBox3.Controls.Add(Me.btnCapturaCroquis)
        Me.GroupBox3.Location = New System.Drawing.Point(668, 237)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(320, 205)
        Me.GroupBox3.TabIndex = 83
        Me.GroupBox3.TabStop = False
        '
        'FormInstalacionesElectricas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1002, 453)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.GroupBoxCables)
        Me.Controls.Add(Me.GroupBoxCedulas)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormInstalacionesElectricas"
        Me.Text = "Cuantificador - Instalaciones Eléctricas"
        Me.GroupBoxCedulas.ResumeLayout(False)
        Me.GroupBoxCedulas.PerformLayout()
        Me.GroupBoxCables.ResumeLayout(False)
        Me.GroupBoxCables.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBoxCedulas As System.Windows.Forms.GroupBox
    Friend WithEvents txtCedulaCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtCedulaConsecutivo As System.Windows.Forms.TextBox
    Friend WithEvents txtCedulaEtiqueta As System.Windows.Forms.TextBox
    Friend WithEvents txtCedula2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCedula1 As System.Windows.Forms.TextBox
    Friend WithEvents btnCedulaEliminar As System.Windows.Forms.Button
    Friend WithEvents btnCedulaEditar As System.Windows.Forms.Button
    Friend WithEvents btnCedulaCrear As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Etiqueta As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnCedulaUp As System.Windows.Forms.Button
    Friend WithEvents BtnCedulaDown As System.Windows.Forms.Button
    Friend WithEvents GroupBoxCables As System.Windows.Forms.GroupBox
    Friend WithEvents btnCablesUp As System.Windows.Forms.Button
    Friend WithEvents btnCablesDown As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CommandButton4 As System.Windows.Forms.Button
    Friend WithEvents CommandButton6 As System.Windows.Forms.Button
    Friend WithEvents CommandButton3 As System.Windows.Forms.Button
    Friend WithEvents txtCablesCoca As System.Windows.Forms.TextBox
    Friend WithEvents txtCableNum As System.Windows.Forms.TextBox
    Friend WithEvents txtCableCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtCable2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCable1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDescripcion As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAlturaTuberia As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTamañoEtiqueta As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFactorDeEscala As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtHojaExcelLimpia As System.Windows.Forms.TextBox
    Friend WithEvents CmbCuantificar As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnCargar As System.Windows.Forms.Button
    Friend WithEvents btnGuardar As System.Windows.Forms.Button
    Friend WithEvents btnCuantificarPlanta As System.Windows.Forms.Button
    Friend WithEvents btnCapturaCroquis As System.Windows.Forms.Button
    Friend WithEvents btnOcultar As System.Windows.Forms.Button
    Friend WithEvents btnCuantificarAltura As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnCedulaColor As System.Windows.Forms.Button
End Class
