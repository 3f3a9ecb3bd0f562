<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatoFecha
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
        Me.GB_Formato = New System.Windows.Forms.GroupBox()
        Me.RB_Anio = New System.Windows.Forms.RadioButton()
        Me.RB_MesAnio = New System.Windows.Forms.RadioButton()
        Me.RB_DiaMesAnio = New System.Windows.Forms.RadioButton()
        Me.RB_Semana = New System.Windows.Forms.RadioButton()
        Me.RB_Mes = New System.Windows.Forms.RadioButton()
        Me.BT_Aceptar = New System.Windows.Forms.Button()
        Me.BT_Cancelar = New System.Windows.Forms.Button()
        Me.GB_Formato.SuspendLayout()
        Me.SuspendLayout()
        '
        'GB_Formato
        '
        Me.GB_Formato.Controls.Add(Me.RB_Anio)
        Me.GB_Formato.Controls.Add(Me.RB_MesAnio)
        Me.GB_Formato.Controls.Add(Me.RB_DiaMesAnio)
        Me.GB_Formato.Controls.Add(Me.RB_Semana)
        Me.GB_Formato.Controls.Add(Me.RB_Mes)
        Me.GB_Formato.Location = New System.Drawing.Point(12, 12)
        Me.GB_Formato.Name = "GB_Formato"
        Me.GB_Formato.Size = New System.Drawing.Size(179, 140)
        Me.GB_Formato.TabIndex = 0
        Me.GB_Formato.TabStop = False
        Me.GB_Formato.Text = "Las columnas X son:"
        '
        'RB_Anio
        '
        Me.RB_Anio.AutoSize = True
        Me.RB_Anio.Checked = True
        Me.RB_Anio.Location = New System.Drawing.Point(6, 19)
        Me.RB_Anio.Name = "RB_Anio"
        Me.RB_Anio.Size = New System.Drawing.Size(120, 17)
        Me.RB_Anio.TabIndex = 0
        Me.RB_Anio.Tag = -1
        Me.RB_Anio.Text = "Año"
        Me.RB_Anio.UseVisualStyleBackColor = True
        '
        'RB_MesAnio
        '
        Me.RB_MesAnio.AutoSize = True
        Me.RB_MesAnio.Location = New System.Drawing.Point(6, 42)
        Me.RB_MesAnio.Name = "RB_MesAnio"
        Me.RB_MesAnio.Size = New System.Drawing.Size(120, 17)
        Me.RB_MesAnio.TabIndex = 1
        Me.RB_MesAnio.Tag = -2
        Me.RB_MesAnio.Text = "Mes y año"
        Me.RB_MesAnio.UseVisualStyleBackColor = True
        '
        'RB_DiaMesAnio
        '
        Me.RB_DiaMesAnio.AutoSize = True
        Me.RB_DiaMesAnio.Location = New System.Drawing.Point(6, 65)
        Me.RB_DiaMesAnio.Name = "RB_DiaMesAnio"
        Me.RB_DiaMesAnio.Size = New System.Drawing.Size(120, 17)
        Me.RB_DiaMesAnio.TabIndex = 2
        Me.RB_DiaMesAnio.Tag = -3
        Me.RB_DiaMesAnio.Text = "Día, mes y año"
        Me.RB_DiaMesAnio.UseVisualStyleBackColor = True
        '
        'RB_Semana
        '
        Me.RB_Semana.AutoSize = True
        Me.RB_Semana.Location = New System.Drawing.Point(6, 88)
        Me.RB_Semana.Name = "RB_Semana"
        Me.RB_Semana.Size = New System.Drawing.Size(120, 17)
        Me.RB_Semana.TabIndex = 3
        Me.RB_Semana.Tag = -4
        Me.RB_Semana.Text = "Semana"
        Me.RB_Semana.UseVisualStyleBackColor = True
        '
        'RB_Mes
        '
        Me.RB_Mes.AutoSize = True
        Me.RB_Mes.Location = New System.Drawing.Point(6, 111)
        Me.RB_Mes.Name = "RB_Mes"
        Me.RB_Mes.Size = New System.Drawing.Size(120, 17)
        Me.RB_Mes.TabIndex = 4
        Me.RB_Mes.Tag = -5
        Me.RB_Mes.Text = "Mes"
        Me.RB_Mes.UseVisualStyleBackColor = True
        '
        'BT_Aceptar
        '
        Me.BT_Aceptar.Location = New System.Drawing.Point(215, 12)
        Me.BT_Aceptar.Name = "BT_Aceptar"
        Me.BT_Aceptar.Size = New System.Drawing.Size(75, 23)
        Me.BT_Aceptar.TabIndex = 1
        Me.BT_Aceptar.Text = "Aceptar"
        Me.BT_Aceptar.UseVisualStyleBackColor = True
        '
        'BT_Cancelar
        '
        Me.BT_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BT_Cancelar.Location = New System.Drawing.Point(215, 41)
        Me.BT_Cancelar.Name = "BT_Cancelar"
        Me.BT_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.BT_Cancelar.TabIndex = 2
        Me.BT_Cancelar.Text = "Cancelar"
        Me.BT_Cancelar.UseVisualStyleBackColor = True
        '
        'FormatoFecha
        '
        Me.AcceptButton = Me.BT_Aceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BT_Cancelar
        Me.ClientSize = New System.Drawing.Size(302, 164)
        Me.Controls.Add(Me.BT_Cancelar)
        Me.Controls.Add(Me.BT_Aceptar)
        Me.Controls.Add(Me.GB_Formato)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormatoFecha"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formato de fecha"
        Me.GB_Formato.ResumeLayout(False)
        Me.GB_Formato.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GB_Formato As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Anio As System.Windows.Forms.RadioButton
    Friend WithEvents RB_MesAnio As System.Windows.Forms.RadioButton
    Friend WithEvents RB_DiaMesAnio As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Semana As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Mes As System.Windows.Forms.RadioButton
    Friend WithEvents BT_Aceptar As System.Windows.Forms.Button
    Friend WithEvents BT_Cancelar As System.Windows.Forms.Button

End Class
