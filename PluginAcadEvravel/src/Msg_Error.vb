Public Class Msg_Error

    Private esPrimeraVez As Boolean = True

    Public Sub New(mensaje As String)

        ' Llamada necesaria para diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.lError.Text = mensaje
        ' The label auto-sizes to the text, so a 200 wide label gives 69 + 200 + 20 = 289.
        Me.Width = Me.lError.Location.X + Me.lError.Width + 20
    End Sub
    

    Private Sub Msg_Error_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Scale only once per instance, even if Load runs again.
        If esPrimeraVez Then
            Call ControlResolucion.EscalarFormulario(Me)
            esPrimeraVez = False
        End If
    End Sub
End Class
