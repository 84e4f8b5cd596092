<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLibre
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLibre))
        Me.BtnOcultar = New System.Windows.Forms.Button()
        Me.BtnCroquis = New System.Windows.Forms.Button()
        Me.BtnCuantificar = New System.Windows.Forms.Button()
        Me.CmbPrecision = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxtEscalaDWG = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtTamanoEtiqueta = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtConsecutivo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCuantificadorLibreColorSelect = New System.Windows.Forms.Button()
        Me.CmbCuantificar = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmbNoElementos = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmbEtiqueta = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnOcultar
        '
        Me.BtnOcultar.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.BtnOcultar.FlatAppearance.BorderSize = 0
        Me.BtnOcultar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnOcultar.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.BtnOcultar.ForeColor = System.Drawing.Color.White
        Me.BtnOcultar.Location = New System.Drawing.Point(290, 339)
        Me.BtnOcultar.Name = "BtnOcultar"
        Me.BtnOcultar.Size = New System.Drawing.Size(120, 35)
        Me.BtnOcultar.TabIndex = 35
        Me.BtnOcultar.Text = "Ocultar"
        Me.BtnOcultar.UseVisualStyleBackColor = False
        '
        'BtnCroquis
        '
        Me.BtnCroquis.BackColor = System.Drawing.Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(181, Byte), Integer))
        Me.BtnCroquis.FlatAppearance.BorderSize = 0
        Me.BtnCroquis.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCroquis.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.BtnCroquis.ForeColor = System.Drawing.Color.White
        Me.BtnCroquis.Location = New System.Drawing.Point(153, 339)
        Me.BtnCroquis.Name = "BtnCroquis"
        Me.BtnCroquis.Size = New System.Drawing.Size(120, 35)
        Me.BtnCroquis.TabIndex = 34
        Me.BtnCroquis.Text = "Croquis"
        Me.BtnCroquis.UseVisualStyleBackColor = False
        '
        'BtnCuantificar
        '
        Me.BtnCuantificar.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.BtnCuantificar.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnCuantificar.FlatAppearance.BorderSize = 0
        Me.BtnCuantificar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BtnCuantificar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCuantificar.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCuantificar.ForeColor = System.Drawing.Color.White
        Me.BtnCuantificar.Location = New System.Drawing.Point(16, 339)
        Me.BtnCuantificar.Name = "BtnCuantificar"
        Me.BtnCuantificar.Size = New System.Drawing.Size(120, 35)
        Me.BtnCuantificar.TabIndex = 33
        Me.BtnCuantificar.Text = "Cuantificar"
        Me.BtnCuantificar.UseVisualStyleBackColor = False
        '
        'CmbPrecision
        '
        Me.CmbPrecision.FormattingEnabled = True
        Me.CmbPrecision.Location = New System.Drawing.Point(27, 136)
        Me.CmbPrecision.Name = "CmbPrecision"
        Me.CmbPrecision.Size = New System.Drawing.Size(159, 25)
        Me.CmbPrecision.TabIndex = 32
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(24, 116)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 17)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Precisión"
        '
        'TxtEscalaDWG
        '
        Me.TxtEscalaDWG.BackColor = System.Drawing.Color.White
        Me.TxtEscalaDWG.Location = New System.Drawing.Point(230, 136)
        Me.TxtEscalaDWG.Name = "TxtEscalaDWG"
        Me.TxtEscalaDWG.Size = New System.Drawing.Size(121, 25)
        Me.TxtEscalaDWG.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(227, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 17)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Escala DWG"
        '
        'TxtTamanoEtiqueta
        '
        Me.TxtTamanoEtiqueta.BackColor = System.Drawing.Color.White
        Me.TxtTamanoEtiqueta.Location = New System.Drawing.Point(230, 92)
        Me.TxtTamanoEtiqueta.Name = "TxtTamanoEtiqueta"
        Me.TxtTamanoEtiqueta.Size = New System.Drawing.Size(121, 25)
        Me.TxtTamanoEtiqueta.TabIndex = 28
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(227, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 17)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Tamaño de Etiqueta"
        '
        'TxtConsecutivo
        '
        Me.TxtConsecutivo.BackColor = System.Drawing.Color.White
        Me.TxtConsecutivo.Location = New System.Drawing.Point(230, 44)
        Me.TxtConsecutivo.Name = "TxtConsecutivo"
        Me.TxtConsecutivo.Size = New System.Drawing.Size(121, 25)
        Me.TxtConsecutivo.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(227, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 17)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Consecutivo"
        '
        'btnCuantificadorLibreColorSelect
        '
        Me.btnCuantificadorLibreColorSelect.Location = New System.Drawing.Point(230, 41)
        Me.btnCuantificadorLibreColorSelect.Name = "btnCuantificadorLibreColorSelect"
        Me.btnCuantificadorLibreColorSelect.Size = New System.Drawing.Size(121, 25)
        Me.btnCuantificadorLibreColorSelect.TabIndex = 24
        Me.btnCuantificadorLibreColorSelect.Text = "..."
        Me.btnCuantificadorLibreColorSelect.UseVisualStyleBackColor = True
        '
        'CmbCuantificar
        '
        Me.CmbCuantificar.FormattingEnabled = True
        Me.CmbCuantificar.Location = New System.Drawing.Point(27, 88)
        Me.CmbCuantificar.Name = "CmbCuantificar"
        Me.CmbCuantificar.Size = New System.Drawing.Size(159, 25)
        Me.CmbCuantificar.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(24, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Cuantificar"
        '
        'CmbNoElementos
        '
        Me.CmbNoElementos.FormattingEnabled = True
        Me.CmbNoElementos.Location = New System.Drawing.Point(27, 41)
        Me.CmbNoElementos.Name = "CmbNoElementos"
        Me.CmbNoElementos.Size = New System.Drawing.Size(159, 25)
        Me.CmbNoElementos.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(24, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 17)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Número de Elementos"
        '
        'CmbEtiqueta
        '
        Me.CmbEtiqueta.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CmbEtiqueta.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.CmbEtiqueta.FormattingEnabled = True
        Me.CmbEtiqueta.Location = New System.Drawing.Point(27, 41)
        Me.CmbEtiqueta.Name = "CmbEtiqueta"
        Me.CmbEtiqueta.Size = New System.Drawing.Size(159, 25)
        Me.CmbEtiqueta.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(24, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 17)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Prefijo Etiqueta"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.btnCuantificadorLibreColorSelect)
        Me.GroupBox1.Controls.Add(Me.CmbEtiqueta)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox1.Location = New System.Drawing.Point(16, 51)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(394, 87)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parámetros Iniciales"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(230, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(121, 17)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Color Seleccionado"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label8.Location = New System.Drawing.Point(12, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(257, 21)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Parámetros - Cuantificador Libre"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(127, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(16, 33)
        Me.Label10.MaximumSize = New System.Drawing.Size(0, 2)
        Me.Label10.MinimumSize = New System.Drawing.Size(395, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(395, 2)
        Me.Label10.TabIndex = 38
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.TxtEscalaDWG)
        Me.GroupBox2.Controls.Add(Me.TxtTamanoEtiqueta)
        Me.GroupBox2.Controls.Add(Me.TxtConsecutivo)
        Me.GroupBox2.Controls.Add(Me.CmbPrecision)
        Me.GroupBox2.Controls.Add(Me.CmbCuantificar)
        Me.GroupBox2.Controls.Add(Me.CmbNoElementos)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.GroupBox2.Location = New System.Drawing.Point(16, 144)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(394, 184)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cuantificación"
        '
        'FormLibre
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(426, 386)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnOcultar)
        Me.Controls.Add(Me.BtnCroquis)
        Me.Controls.Add(Me.BtnCuantificar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FormLibre"
        Me.Text = "Cuantificador - Libre"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnOcultar As Button
    Friend WithEvents BtnCroquis As Button
    Friend WithEvents BtnCuantificar As Button
    Friend WithEvents CmbPrecision As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TxtEscalaDWG As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TxtTamanoEtiqueta As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtConsecutivo As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents btnCuantificadorLibreColorSelect As Button
    Friend WithEvents CmbCuantificar As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CmbNoElementos As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents CmbEtiqueta As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents GroupBox2 As GroupBox
End Class
