<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportarToBD
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LB_BD = New System.Windows.Forms.Label()
        Me.RB_Externa = New System.Windows.Forms.RadioButton()
        Me.RB_AQT = New System.Windows.Forms.RadioButton()
        Me.BT_Exportar = New System.Windows.Forms.Button()
        Me.GB_Resultados = New System.Windows.Forms.GroupBox()
        Me.CB_Acuiferos = New System.Windows.Forms.CheckBox()
        Me.CB_Recargas = New System.Windows.Forms.CheckBox()
        Me.CB_Bombeos = New System.Windows.Forms.CheckBox()
        Me.CB_Aporta = New System.Windows.Forms.CheckBox()
        Me.CB_Retorno = New System.Windows.Forms.CheckBox()
        Me.CB_rio3 = New System.Windows.Forms.CheckBox()
        Me.CB_rio2 = New System.Windows.Forms.CheckBox()
        Me.CB_rio1 = New System.Windows.Forms.CheckBox()
        Me.CB_Centrales = New System.Windows.Forms.CheckBox()
        Me.CB_Tomas = New System.Windows.Forms.CheckBox()
        Me.CB_Demandas = New System.Windows.Forms.CheckBox()
        Me.CB_Embalses = New System.Windows.Forms.CheckBox()
        Me.CB_ParamControl = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GB_Resultados.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LB_BD)
        Me.GroupBox1.Controls.Add(Me.RB_Externa)
        Me.GroupBox1.Controls.Add(Me.RB_AQT)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(179, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Base de Datos"
        '
        'LB_BD
        '
        Me.LB_BD.AutoSize = True
        Me.LB_BD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LB_BD.Location = New System.Drawing.Point(31, 71)
        Me.LB_BD.Name = "LB_BD"
        Me.LB_BD.Size = New System.Drawing.Size(103, 13)
        Me.LB_BD.TabIndex = 2
        Me.LB_BD.Text = "RESULTADOS.mdb"
        Me.LB_BD.Visible = False
        '
        'RB_Externa
        '
        Me.RB_Externa.AutoSize = True
        Me.RB_Externa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_Externa.Location = New System.Drawing.Point(6, 42)
        Me.RB_Externa.Name = "RB_Externa"
        Me.RB_Externa.Size = New System.Drawing.Size(61, 17)
        Me.RB_Externa.TabIndex = 1
        Me.RB_Externa.Text = "Externa"
        Me.RB_Externa.UseVisualStyleBackColor = True
        '
        'RB_AQT
        '
        Me.RB_AQT.AutoSize = True
        Me.RB_AQT.Checked = True
        Me.RB_AQT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB_AQT.Location = New System.Drawing.Point(6, 19)
        Me.RB_AQT.Name = "RB_AQT"
        Me.RB_AQT.Size = New System.Drawing.Size(116, 17)
        Me.RB_AQT.TabIndex = 0
        Me.RB_AQT.TabStop = True
        Me.RB_AQT.Text = "Proyecto AquaTool"
        Me.RB_AQT.UseVisualStyleBackColor = True
        '
        'BT_Exportar
        '
        Me.BT_Exportar.Location = New System.Drawing.Point(215, 12)
        Me.BT_Exportar.Name = "BT_Exportar"
        Me.BT_Exportar.Size = New System.Drawing.Size(75, 23)
        Me.BT_Exportar.TabIndex = 1
        Me.BT_Exportar.Text = "Exportar"
        Me.BT_Exportar.UseVisualStyleBackColor = True
        '
        'GB_Resultados
        '
        Me.GB_Resultados.Controls.Add(Me.CB_ParamControl)
        Me.GB_Resultados.Controls.Add(Me.CB_Acuiferos)
        Me.GB_Resultados.Controls.Add(Me.CB_Recargas)
        Me.GB_Resultados.Controls.Add(Me.CB_Bombeos)
        Me.GB_Resultados.Controls.Add(Me.CB_Aporta)
        Me.GB_Resultados.Controls.Add(Me.CB_Retorno)
        Me.GB_Resultados.Controls.Add(Me.CB_rio3)
        Me.GB_Resultados.Controls.Add(Me.CB_rio2)
        Me.GB_Resultados.Controls.Add(Me.CB_rio1)
        Me.GB_Resultados.Controls.Add(Me.CB_Centrales)
        Me.GB_Resultados.Controls.Add(Me.CB_Tomas)
        Me.GB_Resultados.Controls.Add(Me.CB_Demandas)
        Me.GB_Resultados.Controls.Add(Me.CB_Embalses)
        Me.GB_Resultados.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GB_Resultados.Location = New System.Drawing.Point(12, 118)
        Me.GB_Resultados.Name = "GB_Resultados"
        Me.GB_Resultados.Size = New System.Drawing.Size(179, 319)
        Me.GB_Resultados.TabIndex = 2
        Me.GB_Resultados.TabStop = False
        Me.GB_Resultados.Text = "Resultados de:"
        '
        'CB_Acuiferos
        '
        Me.CB_Acuiferos.AutoSize = True
        Me.CB_Acuiferos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Acuiferos.Location = New System.Drawing.Point(7, 273)
        Me.CB_Acuiferos.Name = "CB_Acuiferos"
        Me.CB_Acuiferos.Size = New System.Drawing.Size(72, 17)
        Me.CB_Acuiferos.TabIndex = 11
        Me.CB_Acuiferos.Text = "Acuíferos"
        Me.CB_Acuiferos.UseVisualStyleBackColor = True
        '
        'CB_Recargas
        '
        Me.CB_Recargas.AutoSize = True
        Me.CB_Recargas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Recargas.Location = New System.Drawing.Point(7, 250)
        Me.CB_Recargas.Name = "CB_Recargas"
        Me.CB_Recargas.Size = New System.Drawing.Size(122, 17)
        Me.CB_Recargas.TabIndex = 10
        Me.CB_Recargas.Text = "Recargas Artificiales"
        Me.CB_Recargas.UseVisualStyleBackColor = True
        '
        'CB_Bombeos
        '
        Me.CB_Bombeos.AutoSize = True
        Me.CB_Bombeos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Bombeos.Location = New System.Drawing.Point(7, 227)
        Me.CB_Bombeos.Name = "CB_Bombeos"
        Me.CB_Bombeos.Size = New System.Drawing.Size(127, 17)
        Me.CB_Bombeos.TabIndex = 9
        Me.CB_Bombeos.Text = "Bombeos Adicionales"
        Me.CB_Bombeos.UseVisualStyleBackColor = True
        '
        'CB_Aporta
        '
        Me.CB_Aporta.AutoSize = True
        Me.CB_Aporta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Aporta.Location = New System.Drawing.Point(7, 204)
        Me.CB_Aporta.Name = "CB_Aporta"
        Me.CB_Aporta.Size = New System.Drawing.Size(88, 17)
        Me.CB_Aporta.TabIndex = 8
        Me.CB_Aporta.Text = "Aportaciones"
        Me.CB_Aporta.UseVisualStyleBackColor = True
        '
        'CB_Retorno
        '
        Me.CB_Retorno.AutoSize = True
        Me.CB_Retorno.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Retorno.Location = New System.Drawing.Point(7, 181)
        Me.CB_Retorno.Name = "CB_Retorno"
        Me.CB_Retorno.Size = New System.Drawing.Size(116, 17)
        Me.CB_Retorno.TabIndex = 7
        Me.CB_Retorno.Text = "Retorno Superficial"
        Me.CB_Retorno.UseVisualStyleBackColor = True
        '
        'CB_rio3
        '
        Me.CB_rio3.AutoSize = True
        Me.CB_rio3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_rio3.Location = New System.Drawing.Point(7, 158)
        Me.CB_rio3.Name = "CB_rio3"
        Me.CB_rio3.Size = New System.Drawing.Size(108, 17)
        Me.CB_rio3.TabIndex = 6
        Me.CB_rio3.Text = "Tramos de río T3"
        Me.CB_rio3.UseVisualStyleBackColor = True
        '
        'CB_rio2
        '
        Me.CB_rio2.AutoSize = True
        Me.CB_rio2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_rio2.Location = New System.Drawing.Point(7, 135)
        Me.CB_rio2.Name = "CB_rio2"
        Me.CB_rio2.Size = New System.Drawing.Size(108, 17)
        Me.CB_rio2.TabIndex = 5
        Me.CB_rio2.Text = "Tramos de río T2"
        Me.CB_rio2.UseVisualStyleBackColor = True
        '
        'CB_rio1
        '
        Me.CB_rio1.AutoSize = True
        Me.CB_rio1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_rio1.Location = New System.Drawing.Point(7, 112)
        Me.CB_rio1.Name = "CB_rio1"
        Me.CB_rio1.Size = New System.Drawing.Size(108, 17)
        Me.CB_rio1.TabIndex = 4
        Me.CB_rio1.Text = "Tramos de río T1"
        Me.CB_rio1.UseVisualStyleBackColor = True
        '
        'CB_Centrales
        '
        Me.CB_Centrales.AutoSize = True
        Me.CB_Centrales.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Centrales.Location = New System.Drawing.Point(7, 89)
        Me.CB_Centrales.Name = "CB_Centrales"
        Me.CB_Centrales.Size = New System.Drawing.Size(143, 17)
        Me.CB_Centrales.TabIndex = 3
        Me.CB_Centrales.Text = "Centrales Hidroeléctricas"
        Me.CB_Centrales.UseVisualStyleBackColor = True
        '
        'CB_Tomas
        '
        Me.CB_Tomas.AutoSize = True
        Me.CB_Tomas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Tomas.Location = New System.Drawing.Point(7, 66)
        Me.CB_Tomas.Name = "CB_Tomas"
        Me.CB_Tomas.Size = New System.Drawing.Size(122, 17)
        Me.CB_Tomas.TabIndex = 2
        Me.CB_Tomas.Text = "Tomas de Demanda"
        Me.CB_Tomas.UseVisualStyleBackColor = True
        '
        'CB_Demandas
        '
        Me.CB_Demandas.AutoSize = True
        Me.CB_Demandas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Demandas.Location = New System.Drawing.Point(7, 43)
        Me.CB_Demandas.Name = "CB_Demandas"
        Me.CB_Demandas.Size = New System.Drawing.Size(77, 17)
        Me.CB_Demandas.TabIndex = 1
        Me.CB_Demandas.Text = "Demandas"
        Me.CB_Demandas.UseVisualStyleBackColor = True
        '
        'CB_Embalses
        '
        Me.CB_Embalses.AutoSize = True
        Me.CB_Embalses.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Embalses.Location = New System.Drawing.Point(7, 20)
        Me.CB_Embalses.Name = "CB_Embalses"
        Me.CB_Embalses.Size = New System.Drawing.Size(71, 17)
        Me.CB_Embalses.TabIndex = 0
        Me.CB_Embalses.Text = "Embalses"
        Me.CB_Embalses.UseVisualStyleBackColor = True
        '
        'CB_ParamControl
        '
        Me.CB_ParamControl.AutoSize = True
        Me.CB_ParamControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_ParamControl.Location = New System.Drawing.Point(6, 296)
        Me.CB_ParamControl.Name = "CB_ParamControl"
        Me.CB_ParamControl.Size = New System.Drawing.Size(130, 17)
        Me.CB_ParamControl.TabIndex = 12
        Me.CB_ParamControl.Text = "Parámetros de Control"
        Me.CB_ParamControl.UseVisualStyleBackColor = True
        '
        'ExportarToBD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GB_Resultados)
        Me.Controls.Add(Me.BT_Exportar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ExportarToBD"
        Me.Size = New System.Drawing.Size(298, 452)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GB_Resultados.ResumeLayout(False)
        Me.GB_Resultados.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Externa As System.Windows.Forms.RadioButton
    Friend WithEvents RB_AQT As System.Windows.Forms.RadioButton
    Friend WithEvents BT_Exportar As System.Windows.Forms.Button
    Friend WithEvents GB_Resultados As System.Windows.Forms.GroupBox
    Friend WithEvents CB_Acuiferos As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Recargas As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Bombeos As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Aporta As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Retorno As System.Windows.Forms.CheckBox
    Friend WithEvents CB_rio3 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_rio2 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_rio1 As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Centrales As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Tomas As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Demandas As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Embalses As System.Windows.Forms.CheckBox
    Friend WithEvents LB_BD As System.Windows.Forms.Label
    Friend WithEvents CB_ParamControl As System.Windows.Forms.CheckBox

End Class
