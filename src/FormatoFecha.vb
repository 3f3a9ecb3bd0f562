Public Class FormatoFecha
#Region " Miembros "
    Private mDatos As ControlDatosLib
#End Region
#Region " Propiedades "
    ''' <summary>
    ''' The reader whose CodFecha, or CodFecha_Obs when it reads observed data, takes the code
    ''' chosen here.
    ''' </summary>
    Public WriteOnly Property AsignarDatos() As ControlDatosLib
        Set(ByVal value As ControlDatosLib)
            mDatos = value
        End Set
    End Property
#End Region
#Region " Eventos "
    ''' <summary>
    ''' Each option's Tag holds its code: -1 year, -2 month and year, -3 day, month and year, -4
    ''' week, -5 month. Cancelar leaves the code as it was.
    ''' </summary>
    Private Sub BT_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Aceptar.Click
        For Each opcion As RadioButton In GB_Formato.Controls
            If opcion.Checked Then
                If mDatos.observados Then mDatos.CodFecha_Obs = opcion.Tag Else mDatos.CodFecha = opcion.Tag
            End If
        Next
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
#End Region
End Class
