<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatosConfiguracion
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatosConfiguracion))
        Me.bAceptar = New System.Windows.Forms.Button
        Me.bCancelar = New System.Windows.Forms.Button
        Me.PanelContenido = New System.Windows.Forms.Panel
        Me.DGVApoyos = New System.Windows.Forms.DataGridView
        Me.Nº = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Altura = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GBEscala = New System.Windows.Forms.GroupBox
        Me.TBEscalaX = New System.Windows.Forms.TextBox
        Me.LCotaInicial = New System.Windows.Forms.Label
        Me.LM = New System.Windows.Forms.Label
        Me.TBCotaInicial = New System.Windows.Forms.TextBox
        Me.LEscalaX = New System.Windows.Forms.Label
        Me.TBEscalaY = New System.Windows.Forms.TextBox
        Me.LEscalaY = New System.Windows.Forms.Label
        Me.GBSeleccionCapa = New System.Windows.Forms.GroupBox
        Me.ListadoCapas = New System.Windows.Forms.ComboBox
        Me.PanelBotones = New System.Windows.Forms.Panel
        Me.ControlErroresNumerosIntroducidos = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PanelContenido.SuspendLayout()
        CType(Me.DGVApoyos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBEscala.SuspendLayout()
        Me.GBSeleccionCapa.SuspendLayout()
        Me.PanelBotones.SuspendLayout()
        CType(Me.ControlErroresNumerosIntroducidos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bAceptar
        '
        Me.bAceptar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bAceptar.Location = New System.Drawing.Point(86, 4)
        Me.bAceptar.Margin = New System.Windows.Forms.Padding(4)
        Me.bAceptar.Name = "bAceptar"
        Me.bAceptar.Size = New System.Drawing.Size(100, 28)
        Me.bAceptar.TabIndex = 1
        Me.bAceptar.Text = "Aceptar"
        Me.bAceptar.UseVisualStyleBackColor = True
        '
        'bCancelar
        '
        Me.bCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancelar.Location = New System.Drawing.Point(194, 4)
        Me.bCancelar.Margin = New System.Windows.Forms.Padding(4)
        Me.bCancelar.Name = "bCancelar"
        Me.bCancelar.Size = New System.Drawing.Size(100, 28)
        Me.bCancelar.TabIndex = 2
        Me.bCancelar.Text = "Cancelar"
        Me.bCancelar.UseVisualStyleBackColor = True
        '
        'PanelContenido
        '
        Me.PanelContenido.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelContenido.Controls.Add(Me.DGVApoyos)
        Me.PanelContenido.Controls.Add(Me.GBEscala)
        Me.PanelContenido.Controls.Add(Me.GBSeleccionCapa)
        Me.PanelContenido.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelContenido.Location = New System.Drawing.Point(0, 0)
        Me.PanelContenido.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelContenido.Name = "PanelContenido"
        Me.PanelContenido.Size = New System.Drawing.Size(313, 497)
        Me.PanelContenido.TabIndex = 3
        '
        'DGVApoyos
        '
        Me.DGVApoyos.AllowUserToResizeColumns = False
        Me.DGVApoyos.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DGVApoyos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGVApoyos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVApoyos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGVApoyos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGVApoyos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Nº, Me.Altura})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVApoyos.DefaultCellStyle = DataGridViewCellStyle5
        Me.DGVApoyos.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DGVApoyos.GridColor = System.Drawing.SystemColors.Control
        Me.DGVApoyos.Location = New System.Drawing.Point(13, 230)
        Me.DGVApoyos.Margin = New System.Windows.Forms.Padding(4)
        Me.DGVApoyos.Name = "DGVApoyos"
        Me.DGVApoyos.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVApoyos.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DGVApoyos.RowHeadersVisible = False
        Me.DGVApoyos.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DGVApoyos.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.DGVApoyos.RowTemplate.Height = 24
        Me.DGVApoyos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVApoyos.Size = New System.Drawing.Size(281, 249)
        Me.DGVApoyos.TabIndex = 5
        '
        'Nº
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Nº.DefaultCellStyle = DataGridViewCellStyle3
        Me.Nº.FillWeight = 25.0!
        Me.Nº.HeaderText = "Nº"
        Me.Nº.Name = "Nº"
        Me.Nº.ReadOnly = True
        Me.Nº.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Nº.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Altura
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Altura.DefaultCellStyle = DataGridViewCellStyle4
        Me.Altura.FillWeight = 75.0!
        Me.Altura.HeaderText = "Altura (m)"
        Me.Altura.Name = "Altura"
        Me.Altura.ReadOnly = True
        Me.Altura.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Altura.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GBEscala
        '
        Me.GBEscala.Controls.Add(Me.TBEscalaX)
        Me.GBEscala.Controls.Add(Me.LCotaInicial)
        Me.GBEscala.Controls.Add(Me.LM)
        Me.GBEscala.Controls.Add(Me.TBCotaInicial)
        Me.GBEscala.Controls.Add(Me.LEscalaX)
        Me.GBEscala.Controls.Add(Me.TBEscalaY)
        Me.GBEscala.Controls.Add(Me.LEscalaY)
        Me.GBEscala.Location = New System.Drawing.Point(13, 12)
        Me.GBEscala.Margin = New System.Windows.Forms.Padding(4)
        Me.GBEscala.Name = "GBEscala"
        Me.GBEscala.Padding = New System.Windows.Forms.Padding(4)
        Me.GBEscala.Size = New System.Drawing.Size(281, 116)
        Me.GBEscala.TabIndex = 14
        Me.GBEscala.TabStop = False
        '
        'TBEscalaX
        '
        Me.TBEscalaX.Location = New System.Drawing.Point(128, 16)
        Me.TBEscalaX.Margin = New System.Windows.Forms.Padding(4)
        Me.TBEscalaX.Name = "TBEscalaX"
        Me.TBEscalaX.Size = New System.Drawing.Size(83, 22)
        Me.TBEscalaX.TabIndex = 10
        Me.TBEscalaX.Text = "1000"
        '
        'LCotaInicial
        '
        Me.LCotaInicial.AutoSize = True
        Me.LCotaInicial.Location = New System.Drawing.Point(9, 84)
        Me.LCotaInicial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LCotaInicial.Name = "LCotaInicial"
        Me.LCotaInicial.Size = New System.Drawing.Size(76, 17)
        Me.LCotaInicial.TabIndex = 12
        Me.LCotaInicial.Text = "Cota inicial"
        '
        'LM
        '
        Me.LM.AutoSize = True
        Me.LM.Location = New System.Drawing.Point(220, 84)
        Me.LM.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LM.Name = "LM"
        Me.LM.Size = New System.Drawing.Size(29, 17)
        Me.LM.TabIndex = 13
        Me.LM.Text = "(m)"
        '
        'TBCotaInicial
        '
        Me.TBCotaInicial.Location = New System.Drawing.Point(128, 80)
        Me.TBCotaInicial.Margin = New System.Windows.Forms.Padding(4)
        Me.TBCotaInicial.Name = "TBCotaInicial"
        Me.TBCotaInicial.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TBCotaInicial.Size = New System.Drawing.Size(83, 22)
        Me.TBCotaInicial.TabIndex = 11
        Me.TBCotaInicial.Text = "0"
        '
        'LEscalaX
        '
        Me.LEscalaX.AutoSize = True
        Me.LEscalaX.Location = New System.Drawing.Point(8, 20)
        Me.LEscalaX.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LEscalaX.Name = "LEscalaX"
        Me.LEscalaX.Size = New System.Drawing.Size(119, 17)
        Me.LEscalaX.TabIndex = 7
        Me.LEscalaX.Text = "Escala  X          1:"
        '
        'TBEscalaY
        '
        Me.TBEscalaY.Location = New System.Drawing.Point(128, 48)
        Me.TBEscalaY.Margin = New System.Windows.Forms.Padding(4)
        Me.TBEscalaY.Name = "TBEscalaY"
        Me.TBEscalaY.Size = New System.Drawing.Size(83, 22)
        Me.TBEscalaY.TabIndex = 9
        Me.TBEscalaY.Text = "250"
        '
        'LEscalaY
        '
        Me.LEscalaY.AutoSize = True
        Me.LEscalaY.Location = New System.Drawing.Point(8, 52)
        Me.LEscalaY.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LEscalaY.Name = "LEscalaY"
        Me.LEscalaY.Size = New System.Drawing.Size(119, 17)
        Me.LEscalaY.TabIndex = 8
        Me.LEscalaY.Text = "Escala  Y          1:"
        '
        'GBSeleccionCapa
        '
        Me.GBSeleccionCapa.Controls.Add(Me.ListadoCapas)
        Me.GBSeleccionCapa.Location = New System.Drawing.Point(13, 135)
        Me.GBSeleccionCapa.Margin = New System.Windows.Forms.Padding(4)
        Me.GBSeleccionCapa.Name = "GBSeleccionCapa"
        Me.GBSeleccionCapa.Padding = New System.Windows.Forms.Padding(4)
        Me.GBSeleccionCapa.Size = New System.Drawing.Size(281, 87)
        Me.GBSeleccionCapa.TabIndex = 6
        Me.GBSeleccionCapa.TabStop = False
        Me.GBSeleccionCapa.Text = "Capa del trazado de la planta"
        '
        'ListadoCapas
        '
        Me.ListadoCapas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListadoCapas.FormattingEnabled = True
        Me.ListadoCapas.Location = New System.Drawing.Point(13, 39)
        Me.ListadoCapas.Margin = New System.Windows.Forms.Padding(4)
        Me.ListadoCapas.Name = "ListadoCapas"
        Me.ListadoCapas.Size = New System.Drawing.Size(252, 24)
        Me.ListadoCapas.TabIndex = 0
        '
        'PanelBotones
        '
        Me.PanelBotones.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBotones.Controls.Add(Me.bAceptar)
        Me.PanelBotones.Controls.Add(Me.bCancelar)
        Me.PanelBotones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBotones.Location = New System.Drawing.Point(0, 499)
        Me.PanelBotones.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelBotones.Name = "PanelBotones"
        Me.PanelBotones.Size = New System.Drawing.Size(313, 41)
        Me.PanelBotones.TabIndex = 4
        '
        'ControlErroresNumerosIntroducidos
        '
        Me.ControlErroresNumerosIntroducidos.ContainerControl = Me
        '
        'DatosConfiguracion
        '
        Me.AcceptButton = Me.bAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancelar
        Me.ClientSize = New System.Drawing.Size(313, 540)
        Me.Controls.Add(Me.PanelBotones)
        Me.Controls.Add(Me.PanelContenido)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatosConfiguracion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuración"
        Me.PanelContenido.ResumeLayout(False)
        CType(Me.DGVApoyos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBEscala.ResumeLayout(False)
        Me.GBEscala.PerformLayout()
        Me.GBSeleccionCapa.ResumeLayout(False)
        Me.PanelBotones.ResumeLayout(False)
        CType(Me.ControlErroresNumerosIntroducidos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bAceptar As System.Windows.Forms.Button
    Friend WithEvents bCancelar As System.Windows.Forms.Button
    Friend WithEvents PanelContenido As System.Windows.Forms.Panel
    Friend WithEvents PanelBotones As System.Windows.Forms.Panel
    Friend WithEvents GBSeleccionCapa As System.Windows.Forms.GroupBox
    Friend WithEvents ListadoCapas As System.Windows.Forms.ComboBox
    Friend WithEvents GBEscala As System.Windows.Forms.GroupBox
    Friend WithEvents TBEscalaX As System.Windows.Forms.TextBox
    Friend WithEvents LCotaInicial As System.Windows.Forms.Label
    Friend WithEvents LM As System.Windows.Forms.Label
    Friend WithEvents TBCotaInicial As System.Windows.Forms.TextBox
    Friend WithEvents LEscalaX As System.Windows.Forms.Label
    Friend WithEvents TBEscalaY As System.Windows.Forms.TextBox
    Friend WithEvents LEscalaY As System.Windows.Forms.Label
    Friend WithEvents ControlErroresNumerosIntroducidos As System.Windows.Forms.ErrorProvider
    Friend WithEvents DGVApoyos As System.Windows.Forms.DataGridView
    Friend WithEvents Nº As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Altura As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
