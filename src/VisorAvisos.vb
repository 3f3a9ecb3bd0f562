''' <summary>
''' Shows a progress message while a long job runs.
''' </summary>
Public Class VisorAvisos
    Inherits UserControl

    Private ReadOnly LB_Mensaje As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        Dock = DockStyle.Fill
        Controls.Add(LB_Mensaje)
    End Sub

    Public Property MensajeLabel() As String
        Get
            Return LB_Mensaje.Text
        End Get
        Set(ByVal value As String)
            LB_Mensaje.Text = value
            LB_Mensaje.Refresh()
        End Set
    End Property
End Class
