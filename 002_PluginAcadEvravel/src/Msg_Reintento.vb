Public Class Msg_Reintento
    Dim esPrimeraVez As Boolean = True
    Sub New(ByVal mensaje As String)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        lReintento.Text = mensaje
        ' The width follows the text's right edge plus 20 pixels, so it must come after setting
        ' the text.
        'Nunca más estrecho que en el diseño, para que quepan los dos botones
        Me.Width = Math.Max(Me.Width, lReintento.Location.X + lReintento.Width + 20)

    End Sub

    Private Sub Msg_Reintento_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Scale only once, so another Load does not scale the form again.
        If esPrimeraVez Then
            ControlResolucion.EscalarFormulario(Me)
            esPrimeraVez = False
        End If

    End Sub
End Class
