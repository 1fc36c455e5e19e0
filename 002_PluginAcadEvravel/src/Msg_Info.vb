''' <summary>
''' Shows a message in an information form widened to the label's right edge plus 20 pixels, running
''' EscalarFormulario on first Load only.
''' </summary>
Public Class Msg_Info
    Private esPrimeraVez As Boolean = True

    Public Sub New(mensaje As String)

        InitializeComponent()
        lInfo.Text = mensaje
        Me.Width = lInfo.Location.X + lInfo.Width + 20
    End Sub
    Private Sub Msg_Info_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If esPrimeraVez Then
            EscalarFormulario(Me)
            esPrimeraVez = False
        End If
    End Sub
End Class
