<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Msg_Info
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
    'Se puede modificar utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Msg_Info))
        Me.bContinuar = New System.Windows.Forms.Button()
        Me.PanelContenido = New System.Windows.Forms.Panel()
        Me.PBError = New System.Windows.Forms.PictureBox()
        Me.lInfo = New System.Windows.Forms.Label()
        Me.PanelBotones = New System.Windows.Forms.Panel()
        Me.PanelContenido.SuspendLayout()
        CType(Me.PBError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBotones.SuspendLayout()
        Me.SuspendLayout()
        '
        'bContinuar
        '
        Me.bContinuar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bContinuar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bContinuar.Location = New System.Drawing.Point(10, 10)
        Me.bContinuar.Margin = New System.Windows.Forms.Padding(4)
        Me.bContinuar.Name = "bContinuar"
        Me.bContinuar.Size = New System.Drawing.Size(100, 28)
        Me.bContinuar.TabIndex = 1
        Me.bContinuar.Text = "Continuar"
        Me.bContinuar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.bContinuar.UseVisualStyleBackColor = True
        '
        'PanelContenido
        '
        Me.PanelContenido.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelContenido.Controls.Add(Me.PBError)
        Me.PanelContenido.Controls.Add(Me.lInfo)
        Me.PanelContenido.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelContenido.Location = New System.Drawing.Point(0, 0)
        Me.PanelContenido.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelContenido.Name = "PanelContenido"
        Me.PanelContenido.Size = New System.Drawing.Size(127, 112)
        Me.PanelContenido.TabIndex = 3
        '
        'PBError
        '
        Me.PBError.BackColor = System.Drawing.Color.White
        Me.PBError.BackgroundImage = Global.Plugin_Acad_Evravel.My.Resources.Resources.info
        Me.PBError.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PBError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PBError.Location = New System.Drawing.Point(11, 11)
        Me.PBError.Margin = New System.Windows.Forms.Padding(4)
        Me.PBError.Name = "PBError"
        Me.PBError.Size = New System.Drawing.Size(50, 50)
        Me.PBError.TabIndex = 2
        Me.PBError.TabStop = False
        '
        'lInfo
        '
        Me.lInfo.AutoSize = True
        Me.lInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lInfo.Location = New System.Drawing.Point(69, 26)
        Me.lInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lInfo.Name = "lInfo"
        Me.lInfo.Size = New System.Drawing.Size(12, 17)
        Me.lInfo.TabIndex = 0
        Me.lInfo.Text = "."
        '
        'PanelBotones
        '
        Me.PanelBotones.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBotones.Controls.Add(Me.bContinuar)
        Me.PanelBotones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBotones.Location = New System.Drawing.Point(0, 75)
        Me.PanelBotones.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelBotones.Name = "PanelBotones"
        Me.PanelBotones.Size = New System.Drawing.Size(127, 48)
        Me.PanelBotones.TabIndex = 4
        '
        'Msg_Info
        '
        Me.AcceptButton = Me.bContinuar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(127, 123)
        Me.Controls.Add(Me.PanelBotones)
        Me.Controls.Add(Me.PanelContenido)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Msg_Info"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Información"
        Me.PanelContenido.ResumeLayout(False)
        Me.PanelContenido.PerformLayout()
        CType(Me.PBError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBotones.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bContinuar As System.Windows.Forms.Button
    Friend WithEvents PanelContenido As System.Windows.Forms.Panel
    Friend WithEvents PanelBotones As System.Windows.Forms.Panel
    Friend WithEvents lInfo As System.Windows.Forms.Label
    Friend WithEvents PBError As System.Windows.Forms.PictureBox
End Class
