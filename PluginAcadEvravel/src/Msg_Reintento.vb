Public Class Msg_Reintento
    Private esPrimeraVez As Boolean = True
    Sub New(mensaje As String)
        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.lReintento.Text = mensaje
        ' The label auto-sizes to the text, so a 200 wide label gives 69 + 200 + 20 = 289.
        'Nunca más estrecho que en el diseño, para que quepan los dos botones
        Me.Width = Math.Max(Me.Width, Me.lReintento.Location.X + Me.lReintento.Width + 20)
    End Sub
    Private Sub Msg_Reintento_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scale only once per instance, even if Load runs again.
        If esPrimeraVez Then
            Call ControlResolucion.EscalarFormulario(Me)
            esPrimeraVez = False
        End If
    End Sub
End Class
