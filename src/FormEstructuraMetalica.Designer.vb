<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEstructuraMetalica
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEstructuraMetalica))
        Me.CmbPerfilImca = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ListBoxSistemaMetrico = New System.Windows.Forms.ListBox()
        Me.ListBoxSistemaIngles = New System.Windows.Forms.ListBox()
        Me.ListBoxDenominacion = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ChkPeso = New System.Windows.Forms.CheckBox()
        Me.ChkPerimetro = New System.Windows.Forms.CheckBox()
        Me.TxtDesperdicio = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtEtiqueta = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtEscalaDWG = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BtnAgregar = New System.Windows.Forms.Button()
        Me.BtnEditar = New System.Windows.Forms.Button()
        Me.BtnEliminar = New System.Windows.Forms.Button()
        Me.TxtConsecutivo = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LblPerfilCurrent = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LblPerfilCount = New System.Windows.Forms.Label()
        Me.BtnPerfilLeft = New System.Windows.Forms.Button()
        Me.BtnPerfilRight = New System.Windows.Forms.Button()
        Me.SqLiteCommand1 = New System.Data.SQLite.SQLiteCommand()
        Me.CmbHojaA36 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CmbHojaA50 = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CmbPerimetro = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.BtnCargar = New System.Windows.Forms.Button()
        Me.BtnGuardar = New System.Windows.Forms.Button()
        Me.BtnColorTrazoSelect = New System.Windows.Forms.Button()
        Me.CmbGrado = New System.Windows.Forms.ComboBox()
        Me.Grado = New System.Windows.Forms.Label()
        Me.LblPeso = New System.Windows.Forms.Label()
        Me.LblPerimetro = New System.Windows.Forms.Label()
        Me.CmbCuantificar = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.BtnCuantificar = New System.Windows.Forms.Button()
        Me.BtnOcultar = New System.Windows.Forms.Button()
        Me.BtnCroquis = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmbPerfilImca
        '
        Me.CmbPerfilImca.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CmbPerfilImca.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.CmbPerfilImca.FormattingEnabled = True
        Me.CmbPerfilImca.Location = New System.Drawing.Point(11, 42)
        Me.CmbPerfilImca.Name = "CmbPerfilImca"
        Me.CmbPerfilImca.Size = New System.Drawing.Size(159, 25)
        Me.CmbPerfilImca.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 17)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Perfil IMCA"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(148, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 17)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Sistema Métrico"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(288, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 17)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Sistema Inglés"
        '
        'ListBoxSistemaMetrico
        '
        Me.ListBoxSistemaMetrico.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxSistemaMetrico.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ListBoxSistemaMetrico.FormattingEnabled = True
        Me.ListBoxSistemaMetrico.Location = New System.Drawing.Point(151, 102)
        Me.ListBoxSistemaMetrico.Name = "ListBoxSistemaMetrico"
        Me.ListBoxSistemaMetrico.Size = New System.Drawing.Size(120, 134)
        Me.ListBoxSistemaMetrico.TabIndex = 26
        '
        'ListBoxSistemaIngles
        '
        Me.ListBoxSistemaIngles.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxSistemaIngles.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ListBoxSistemaIngles.FormattingEnabled = True
        Me.ListBoxSistemaIngles.Location = New System.Drawing.Point(291, 102)
        Me.ListBoxSistemaIngles.Name = "ListBoxSistemaIngles"
        Me.ListBoxSistemaIngles.Size = New System.Drawing.Size(120, 134)
        Me.ListBoxSistemaIngles.TabIndex = 27
        '
        'ListBoxDenominacion
        '
        Me.ListBoxDenominacion.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxDenominacion.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ListBoxDenominacion.FormattingEnabled = True
        Me.ListBoxDenominacion.Location = New System.Drawing.Point(11, 102)
        Me.ListBoxDenominacion.Name = "ListBoxDenominacion"
        Me.ListBoxDenominacion.Size = New System.Drawing.Size(120, 134)
        Me.ListBoxDenominacion.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 17)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Denominación"
        '
        'ChkPeso
        '
        Me.ChkPeso.AutoSize = True
        Me.ChkPeso.Enabled = False
        Me.ChkPeso.Location = New System.Drawing.Point(894, 20)
        Me.ChkPeso.Name = "ChkPeso"
        Me.ChkPeso.Size = New System.Drawing.Size(92, 17)
        Me.ChkPeso.TabIndex = 34
        Me.ChkPeso.Text = "Peso ( kg/ ml)"
        Me.ChkPeso.UseVisualStyleBackColor = True
        Me.ChkPeso.Visible = False
        '
        'ChkPerimetro
        '
        Me.ChkPerimetro.AutoSize = True
        Me.ChkPerimetro.Location = New System.Drawing.Point(137, 54)
        Me.ChkPerimetro.Name = "ChkPerimetro"
        Me.ChkPerimetro.Size = New System.Drawing.Size(110, 21)
        Me.ChkPerimetro.TabIndex = 35
        Me.ChkPerimetro.Text = "Perímetro (ml)"
        Me.ChkPerimetro.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ChkPerimetro.UseVisualStyleBackColor = True
        '
        'TxtDesperdicio
        '
        Me.TxtDesperdicio.Location = New System.Drawing.Point(14, 133)
        Me.TxtDesperdicio.Name = "TxtDesperdicio"
        Me.TxtDesperdicio.Size = New System.Drawing.Size(117, 25)
        Me.TxtDesperdicio.TabIndex = 38
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 17)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Desperdicio"
        '
        'TxtEtiqueta
        '
        Me.TxtEtiqueta.Location = New System.Drawing.Point(137, 133)
        Me.TxtEtiqueta.Name = "TxtEtiqueta"
        Me.TxtEtiqueta.Size = New System.Drawing.Size(117, 25)
        Me.TxtEtiqueta.TabIndex = 40
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(134, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 17)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Etiqueta (h)"
        '
        'TxtEscalaDWG
        '
        Me.TxtEscalaDWG.Location = New System.Drawing.Point(260, 132)
        Me.TxtEscalaDWG.Name = "TxtEscalaDWG"
        Me.TxtEscalaDWG.Size = New System.Drawing.Size(117, 25)
        Me.TxtEscalaDWG.TabIndex = 42
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(257, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 17)
        Me.Label8.TabIndex = 41
        Me.Label8.Text = "Escala DWG"
        '
        'BtnAgregar
        '
        Me.BtnAgregar.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.BtnAgregar.FlatAppearance.BorderSize = 0
        Me.BtnAgregar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAgregar.ForeColor = System.Drawing.Color.White
        Me.BtnAgregar.Location = New System.Drawing.Point(392, 72)
        Me.BtnAgregar.Name = "BtnAgregar"
        Me.BtnAgregar.Size = New System.Drawing.Size(118, 35)
        Me.BtnAgregar.TabIndex = 43
        Me.BtnAgregar.Text = "Agregar"
        Me.BtnAgregar.UseVisualStyleBackColor = False
        '
        'BtnEditar
        '
        Me.BtnEditar.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.BtnEditar.FlatAppearance.BorderSize = 0
        Me.BtnEditar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnEditar.ForeColor = System.Drawing.Color.White
        Me.BtnEditar.Location = New System.Drawing.Point(392, 158)
        Me.BtnEditar.Name = "BtnEditar"
        Me.BtnEditar.Size = New System.Drawing.Size(118, 35)
        Me.BtnEditar.TabIndex = 44
        Me.BtnEditar.Text = "Editar"
        Me.BtnEditar.UseVisualStyleBackColor = False
        '
        'BtnEliminar
        '
        Me.BtnEliminar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.BtnEliminar.FlatAppearance.BorderSize = 0
        Me.BtnEliminar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnEliminar.ForeColor = System.Drawing.Color.White
        Me.BtnEliminar.Location = New System.Drawing.Point(392, 115)
        Me.BtnEliminar.Name = "BtnEliminar"
        Me.BtnEliminar.Size = New System.Drawing.Size(118, 35)
        Me.BtnEliminar.TabIndex = 45
        Me.BtnEliminar.Text = "Eliminar"
        Me.BtnEliminar.UseVisualStyleBackColor = False
        '
        'TxtConsecutivo
        '
        Me.TxtConsecutivo.Location = New System.Drawing.Point(15, 187)
        Me.TxtConsecutivo.Name = "TxtConsecutivo"
        Me.TxtConsecutivo.Size = New System.Drawing.Size(117, 25)
        Me.TxtConsecutivo.TabIndex = 47
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 167)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 17)
        Me.Label9.TabIndex = 46
        Me.Label9.Text = "Consecutivo"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(23, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 17)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "Perfil"
        '
        'LblPerfilCurrent
        '
        Me.LblPerfilCurrent.AutoSize = True
        Me.LblPerfilCurrent.Location = New System.Drawing.Point(62, 21)
        Me.LblPerfilCurrent.Name = "LblPerfilCurrent"
        Me.LblPerfilCurrent.Size = New System.Drawing.Size(15, 17)
        Me.LblPerfilCurrent.TabIndex = 49
        Me.LblPerfilCurrent.Text = "0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(78, 21)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 17)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "de"
        '
        'LblPerfilCount
        '
        Me.LblPerfilCount.AutoSize = True
        Me.LblPerfilCount.Location = New System.Drawing.Point(101, 21)
        Me.LblPerfilCount.Name = "LblPerfilCount"
        Me.LblPerfilCount.Size = New System.Drawing.Size(15, 17)
        Me.LblPerfilCount.TabIndex = 51
        Me.LblPerfilCount.Text = "0"
        '
        'BtnPerfilLeft
        '
        Me.BtnPerfilLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPerfilLeft.Location = New System.Drawing.Point(9, 37)
        Me.BtnPerfilLeft.Name = "BtnPerfilLeft"
        Me.BtnPerfilLeft.Size = New System.Drawing.Size(75, 23)
        Me.BtnPerfilLeft.TabIndex = 52
        Me.BtnPerfilLeft.Text = "<"
        Me.BtnPerfilLeft.UseVisualStyleBackColor = True
        '
        'BtnPerfilRight
        '
        Me.BtnPerfilRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPerfilRight.Location = New System.Drawing.Point(81, 37)
        Me.BtnPerfilRight.Name = "BtnPerfilRight"
        Me.BtnPerfilRight.Size = New System.Drawing.Size(75, 23)
        Me.BtnPerfilRight.TabIndex = 53
        Me.BtnPerfilRight.Text = ">"
        Me.BtnPerfilRight.UseVisualStyleBackColor = True
        '
        'SqLiteCommand1
        '
        Me.SqLiteCommand1.CommandText = Nothing
        '
        'CmbHojaA36
        '
        Me.CmbHojaA36.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CmbHojaA36.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.CmbHojaA36.FormattingEnabled = True
        Me.CmbHojaA36.Location = New System.Drawing.Point(11, 45)
        Me.CmbHojaA36.Name = "CmbHojaA36"
        Me.CmbHojaA36.Size = New System.Drawing.Size(117, 25)
        Me.CmbHojaA36.TabIndex = 61
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(11, 25)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(66, 17)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = "Hoja A-36"
        '
        'CmbHojaA50
        '
        Me.CmbHojaA50.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CmbHojaA50.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.CmbHojaA50.FormattingEnabled = True
        Me.CmbHojaA50.Location = New System.Drawing.Point(151, 45)
        Me.CmbHojaA50.Name = "CmbHojaA50"
        Me.CmbHojaA50.Size = New System.Drawing.Size(117, 25)
        Me.CmbHojaA50.TabIndex = 63
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(145, 25)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 17)
        Me.Label17.TabIndex = 62
        Me.Label17.Text = "Hoja A-50"
        '
        'CmbPerimetro
        '
        Me.CmbPerimetro.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CmbPerimetro.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.CmbPerimetro.FormattingEnabled = True
        Me.CmbPerimetro.Location = New System.Drawing.Point(291, 45)
        Me.CmbPerimetro.Name = "CmbPerimetro"
        Me.CmbPerimetro.Size = New System.Drawing.Size(117, 25)
        Me.CmbPerimetro.TabIndex = 65
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(288, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(65, 17)
        Me.Label18.TabIndex = 64
        Me.Label18.Text = "Perímetro"
        '
        'BtnCargar
        '
        Me.BtnCargar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.BtnCargar.FlatAppearance.BorderSize = 0
        Me.BtnCargar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCargar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCargar.ForeColor = System.Drawing.Color.White
        Me.BtnCargar.Location = New System.Drawing.Point(201, 88)
        Me.BtnCargar.Name = "BtnCargar"
        Me.BtnCargar.Size = New System.Drawing.Size(135, 35)
        Me.BtnCargar.TabIndex = 67
        Me.BtnCargar.Text = "Cargar"
        Me.BtnCargar.UseVisualStyleBackColor = False
        '
        'BtnGuardar
        '
        Me.BtnGuardar.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.BtnGuardar.FlatAppearance.BorderSize = 0
        Me.BtnGuardar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGuardar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGuardar.ForeColor = System.Drawing.Color.White
        Me.BtnGuardar.Location = New System.Drawing.Point(59, 88)
        Me.BtnGuardar.Name = "BtnGuardar"
        Me.BtnGuardar.Size = New System.Drawing.Size(135, 35)
        Me.BtnGuardar.TabIndex = 66
        Me.BtnGuardar.Text = "Guardar"
        Me.BtnGuardar.UseVisualStyleBackColor = False
        '
        'BtnColorTrazoSelect
        '
        Me.BtnColorTrazoSelect.Location = New System.Drawing.Point(177, 42)
        Me.BtnColorTrazoSelect.Name = "BtnColorTrazoSelect"
        Me.BtnColorTrazoSelect.Size = New System.Drawing.Size(159, 25)
        Me.BtnColorTrazoSelect.TabIndex = 69
        Me.BtnColorTrazoSelect.Text = "..."
        Me.BtnColorTrazoSelect.UseVisualStyleBackColor = True
        '
        'CmbGrado
        '
        Me.CmbGrado.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.CmbGrado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbGrado.FormattingEnabled = True
        Me.CmbGrado.Location = New System.Drawing.Point(13, 80)
        Me.CmbGrado.Name = "CmbGrado"
        Me.CmbGrado.Size = New System.Drawing.Size(117, 25)
        Me.CmbGrado.TabIndex = 71
        '
        'Grado
        '
        Me.Grado.AutoSize = True
        Me.Grado.Location = New System.Drawing.Point(12, 54)
        Me.Grado.Name = "Grado"
        Me.Grado.Size = New System.Drawing.Size(45, 17)
        Me.Grado.TabIndex = 70
        Me.Grado.Text = "Grado"
        '
        'LblPeso
        '
        Me.LblPeso.AutoSize = True
        Me.LblPeso.Location = New System.Drawing.Point(257, 83)
        Me.LblPeso.Name = "LblPeso"
        Me.LblPeso.Size = New System.Drawing.Size(53, 17)
        Me.LblPeso.TabIndex = 72
        Me.LblPeso.Text = "LblPeso"
        '
        'LblPerimetro
        '
        Me.LblPerimetro.AutoSize = True
        Me.LblPerimetro.Location = New System.Drawing.Point(136, 83)
        Me.LblPerimetro.Name = "LblPerimetro"
        Me.LblPerimetro.Size = New System.Drawing.Size(82, 17)
        Me.LblPerimetro.TabIndex = 73
        Me.LblPerimetro.Text = "LblPerimetro"
        '
        'CmbCuantificar
        '
        Me.CmbCuantificar.FormattingEnabled = True
        Me.CmbCuantificar.Location = New System.Drawing.Point(138, 187)
        Me.CmbCuantificar.Name = "CmbCuantificar"
        Me.CmbCuantificar.Size = New System.Drawing.Size(117, 25)
        Me.CmbCuantificar.TabIndex = 75
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(147, 189)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 17)
        Me.Label7.TabIndex = 74
        Me.Label7.Text = "Cuantificar"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(256, 54)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(89, 17)
        Me.Label11.TabIndex = 76
        Me.Label11.Text = "Peso ( kg/ ml)"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(18, 31)
        Me.Label13.MaximumSize = New System.Drawing.Size(0, 2)
        Me.Label13.MinimumSize = New System.Drawing.Size(395, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(395, 2)
        Me.Label13.TabIndex = 78
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label14.Location = New System.Drawing.Point(14, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(389, 21)
        Me.Label14.TabIndex = 77
        Me.Label14.Text = "Parámetros - Cuantificador de Estructura Metálica"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.ListBoxSistemaMetrico)
        Me.GroupBox1.Controls.Add(Me.ListBoxDenominacion)
        Me.GroupBox1.Controls.Add(Me.CmbPerfilImca)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.BtnColorTrazoSelect)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ListBoxSistemaIngles)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox1.Location = New System.Drawing.Point(18, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(427, 249)
        Me.GroupBox1.TabIndex = 79
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parámetros Iniciales"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(190, 20)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(121, 17)
        Me.Label19.TabIndex = 25
        Me.Label19.Text = "Color Seleccionado"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.CmbCuantificar)
        Me.GroupBox2.Controls.Add(Me.TxtConsecutivo)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.LblPeso)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.LblPerimetro)
        Me.GroupBox2.Controls.Add(Me.CmbGrado)
        Me.GroupBox2.Controls.Add(Me.TxtDesperdicio)
        Me.GroupBox2.Controls.Add(Me.TxtEtiqueta)
        Me.GroupBox2.Controls.Add(Me.TxtEscalaDWG)
        Me.GroupBox2.Controls.Add(Me.Grado)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.ChkPerimetro)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.BtnAgregar)
        Me.GroupBox2.Controls.Add(Me.BtnEditar)
        Me.GroupBox2.Controls.Add(Me.BtnEliminar)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox2.Location = New System.Drawing.Point(460, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(526, 249)
        Me.GroupBox2.TabIndex = 80
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.BtnPerfilRight)
        Me.GroupBox3.Controls.Add(Me.BtnPerfilLeft)
        Me.GroupBox3.Controls.Add(Me.LblPerfilCount)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.LblPerfilCurrent)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox3.Location = New System.Drawing.Point(475, 20)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(168, 71)
        Me.GroupBox3.TabIndex = 77
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Perfiles de Cuantificación"
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.CmbHojaA36)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.CmbHojaA50)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.CmbPerimetro)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.BtnCargar)
        Me.GroupBox4.Controls.Add(Me.BtnGuardar)
        Me.GroupBox4.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox4.Location = New System.Drawing.Point(18, 295)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(427, 138)
        Me.GroupBox4.TabIndex = 81
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Depósito de la Información"
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.BtnCuantificar)
        Me.GroupBox5.Controls.Add(Me.BtnOcultar)
        Me.GroupBox5.Controls.Add(Me.BtnCroquis)
        Me.GroupBox5.Location = New System.Drawing.Point(460, 295)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(526, 138)
        Me.GroupBox5.TabIndex = 83
        Me.GroupBox5.TabStop = False
        '
        'BtnCuantificar
        '
        Me.BtnCuantificar.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.BtnCuantificar.FlatAppearance.BorderSize = 0
        Me.BtnCuantificar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCuantificar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCuantificar.ForeColor = System.Drawing.Color.White
        Me.BtnCuantificar.Location = New System.Drawing.Point(15, 33)
        Me.BtnCuantificar.Name = "BtnCuantificar"
        Me.BtnCuantificar.Size = New System.Drawing.Size(160, 80)
        Me.BtnCuantificar.TabIndex = 85
        Me.BtnCuantificar.Text = "Cuantificar"
        Me.BtnCuantificar.UseVisualStyleBackColor = False
        '
        'BtnOcultar
        '
        Me.BtnOcultar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.BtnOcultar.FlatAppearance.BorderSize = 0
        Me.BtnOcultar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnOcultar.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnOcultar.ForeColor = System.Drawing.Color.White
        Me.BtnOcultar.Location = New System.Drawing.Point(349, 33)
        Me.BtnOcultar.Name = "BtnOcultar"
        Me.BtnOcultar.Size = New System.Drawing.Size(160, 80)
        Me.BtnOcultar.TabIndex = 84
        Me.BtnOcultar.Text = "Ocultar"
        Me.BtnOcultar.UseVisualStyleBackColor = False
        '
        'BtnCroquis
        '
        Me.BtnCroquis.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.BtnCroquis.FlatAppearance.BorderSize = 0
        Me.BtnCroquis.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCroquis.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCroquis.ForeColor = System.Drawing.Color.White
        Me.BtnCroquis.Location = New System.Drawing.Point(182, 33)
        Me.BtnCroquis.Name = "BtnCroquis"
        Me.BtnCroquis.Size = New System.Drawing.Size(160, 80)
        Me.BtnCroquis.TabIndex = 83
        Me.BtnCroquis.Text = "Croquis"
        Me.BtnCroquis.UseVisualStyleBackColor = False
        '
        'FormEstructuraMetalica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(999, 449)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ChkPeso)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormEstructuraMetalica"
        Me.Text = "Cuantificador - Estructura Metálica"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CmbPerfilImca As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents ListBoxSistemaMetrico As ListBox
    Friend WithEvents ListBoxSistemaIngles As ListBox
    Friend WithEvents ListBoxDenominacion As ListBox
    Friend WithEvents Label4 As Label
    Friend WithEvents ChkPeso As CheckBox
    Friend WithEvents ChkPerimetro As CheckBox
    Friend WithEvents TxtDesperdicio As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtEtiqueta As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TxtEscalaDWG As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents BtnAgregar As Button
    Friend WithEvents BtnEditar As Button
    Friend WithEvents BtnEliminar As Button
    Friend WithEvents TxtConsecutivo As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents LblPerfilCurrent As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents LblPerfilCount As Label
    Friend WithEvents BtnPerfilLeft As Button
    Friend WithEvents BtnPerfilRight As Button
    Friend WithEvents SqLiteCommand1 As System.Data.SQLite.SQLiteCommand
    Friend WithEvents CmbHojaA36 As ComboBox
    Friend WithEvents Label16 As Label
    Friend WithEvents CmbHojaA50 As ComboBox
    Friend WithEvents Label17 As Label
    Friend WithEvents CmbPerimetro As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents BtnCargar As Button
    Friend WithEvents BtnGuardar As Button
    Friend WithEvents BtnColorTrazoSelect As Button
    Friend WithEvents CmbGrado As ComboBox
    Friend WithEvents Grado As Label
    Friend WithEvents LblPeso As Label
    Friend WithEvents LblPerimetro As Label
    Friend WithEvents CmbCuantificar As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label19 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents BtnCuantificar As Button
    Friend WithEvents BtnOcultar As Button
    Friend WithEvents BtnCroquis As Button
End Class
