<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReconocerForm
    Inherits Recursos.Comun.ControlUX.GalvaraFormModi20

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
        Me.uxbtnCargarCarpeta = New System.Windows.Forms.Button
        Me.uxbtnLeerCodigos = New System.Windows.Forms.Button
        Me.uxtxtDirectorio = New System.Windows.Forms.TextBox
        Me.uxgrd = New System.Windows.Forms.DataGridView
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.uxchkSubCarpetas = New System.Windows.Forms.CheckBox
        Me.uxColumnNumero = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.uxColumnRutaCompleta = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.uxColumnImagen = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.uxColumnValor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.uxColumnFiabilidad = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.uxgrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'uxbtnCargarCarpeta
        '
        Me.uxbtnCargarCarpeta.Location = New System.Drawing.Point(767, 10)
        Me.uxbtnCargarCarpeta.Name = "uxbtnCargarCarpeta"
        Me.uxbtnCargarCarpeta.Size = New System.Drawing.Size(124, 25)
        Me.uxbtnCargarCarpeta.TabIndex = 21
        Me.uxbtnCargarCarpeta.Text = "Cargar carpeta"
        Me.uxbtnCargarCarpeta.UseVisualStyleBackColor = True
        '
        'uxbtnLeerCodigos
        '
        Me.uxbtnLeerCodigos.Enabled = False
        Me.uxbtnLeerCodigos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.uxbtnLeerCodigos.Location = New System.Drawing.Point(767, 38)
        Me.uxbtnLeerCodigos.Name = "uxbtnLeerCodigos"
        Me.uxbtnLeerCodigos.Size = New System.Drawing.Size(124, 25)
        Me.uxbtnLeerCodigos.TabIndex = 20
        Me.uxbtnLeerCodigos.Text = "Leer codigos de barras"
        Me.uxbtnLeerCodigos.UseVisualStyleBackColor = True
        '
        'uxtxtDirectorio
        '
        Me.uxtxtDirectorio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxtxtDirectorio.Location = New System.Drawing.Point(12, 12)
        Me.uxtxtDirectorio.Name = "uxtxtDirectorio"
        Me.uxtxtDirectorio.Size = New System.Drawing.Size(749, 20)
        Me.uxtxtDirectorio.TabIndex = 22
        '
        'uxgrd
        '
        Me.uxgrd.AllowUserToAddRows = False
        Me.uxgrd.AllowUserToDeleteRows = False
        Me.uxgrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uxgrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.uxgrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.uxColumnNumero, Me.uxColumnRutaCompleta, Me.uxColumnImagen, Me.uxColumnValor, Me.uxColumnFiabilidad})
        Me.uxgrd.Location = New System.Drawing.Point(12, 69)
        Me.uxgrd.Name = "uxgrd"
        Me.uxgrd.RowHeadersWidth = 21
        Me.uxgrd.Size = New System.Drawing.Size(879, 607)
        Me.uxgrd.TabIndex = 23
        '
        'uxchkSubCarpetas
        '
        Me.uxchkSubCarpetas.AutoSize = True
        Me.uxchkSubCarpetas.Checked = True
        Me.uxchkSubCarpetas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.uxchkSubCarpetas.Location = New System.Drawing.Point(12, 38)
        Me.uxchkSubCarpetas.Name = "uxchkSubCarpetas"
        Me.uxchkSubCarpetas.Size = New System.Drawing.Size(121, 17)
        Me.uxchkSubCarpetas.TabIndex = 24
        Me.uxchkSubCarpetas.Text = "Incluir Sub Carpetas"
        Me.uxchkSubCarpetas.UseVisualStyleBackColor = True
        '
        'uxColumnNumero
        '
        Me.uxColumnNumero.DataPropertyName = "Numero"
        Me.uxColumnNumero.HeaderText = "Num."
        Me.uxColumnNumero.Name = "uxColumnNumero"
        '
        'uxColumnRutaCompleta
        '
        Me.uxColumnRutaCompleta.DataPropertyName = "RutaCompleta"
        Me.uxColumnRutaCompleta.HeaderText = "Ruta completa"
        Me.uxColumnRutaCompleta.Name = "uxColumnRutaCompleta"
        '
        'uxColumnImagen
        '
        Me.uxColumnImagen.DataPropertyName = "Imagen"
        Me.uxColumnImagen.HeaderText = "Imagen"
        Me.uxColumnImagen.Name = "uxColumnImagen"
        Me.uxColumnImagen.Width = 300
        '
        'uxColumnValor
        '
        Me.uxColumnValor.DataPropertyName = "CodigoBarras"
        Me.uxColumnValor.HeaderText = "CodigoBarras"
        Me.uxColumnValor.Name = "uxColumnValor"
        Me.uxColumnValor.Width = 200
        '
        'uxColumnFiabilidad
        '
        Me.uxColumnFiabilidad.DataPropertyName = "Fiabilidad"
        Me.uxColumnFiabilidad.HeaderText = "Fiabilidad"
        Me.uxColumnFiabilidad.Name = "uxColumnFiabilidad"
        '
        'ReconocerForm
        '
        Me.AutoCubrir = False
        Me.AutoGuardar = False
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(903, 734)
        Me.Controls.Add(Me.uxchkSubCarpetas)
        Me.Controls.Add(Me.uxgrd)
        Me.Controls.Add(Me.uxtxtDirectorio)
        Me.Controls.Add(Me.uxbtnCargarCarpeta)
        Me.Controls.Add(Me.uxbtnLeerCodigos)
        Me.Name = "ReconocerForm"
        Me.Tag = "Buscar16"
        Me.Text = "LectorCodigoBarras"
        Me.TipoAccesoDatos = Recursos.Comun.ControlUX.TipoAccesoDatosFormulario.Modificacion
        CType(Me.uxgrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents uxbtnCargarCarpeta As System.Windows.Forms.Button
    Private WithEvents uxbtnLeerCodigos As System.Windows.Forms.Button
    Friend WithEvents uxtxtDirectorio As System.Windows.Forms.TextBox
    Friend WithEvents uxgrd As System.Windows.Forms.DataGridView
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents uxchkSubCarpetas As System.Windows.Forms.CheckBox
    Friend WithEvents uxColumnNumero As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents uxColumnRutaCompleta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents uxColumnImagen As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents uxColumnValor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents uxColumnFiabilidad As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
