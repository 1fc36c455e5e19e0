''' <summary>
''' Configuration form that validates the scale and initial-elevation text boxes, enables the Accept
''' button only when none of the three watched controls has an error, and lists the poles with their
''' scaled heights in a grid. setApoyos must be called before the form loads. Load sizes and fills
''' the grid. Each keystroke in a scale box revalidates the input and refills the heights.
''' </summary>
Public Class DatosConfiguracion

    Dim esPrimeraVez As Boolean = True
    Dim apoyos As New List(Of cApoyo)

    ''' <summary>
    ''' The list is kept by reference; Load sizes the grid from it, so it must be set before the
    ''' form is shown.
    ''' </summary>
    Public Sub setApoyos(lista As List(Of cApoyo))
        apoyos = lista
    End Sub

    Private Sub TBEscala_KeyUp(sender As Object, e As KeyEventArgs) Handles TBEscalaX.KeyUp, TBEscalaY.KeyUp
        ' Valid input refills the grid so the heights follow the new scale.
        If VerificaDato(sender, Nothing, "Ingrese sólamente números positivos") Then
            bAceptar.Enabled = True
            Call Cargar_Apoyos()
        Else
            bAceptar.Enabled = False
        End If

    End Sub

    Private Sub TBCotaInicial_KeyUp(sender As Object, e As KeyEventArgs) Handles TBCotaInicial.KeyUp
        ' Errors for this box are marked on LM, not on the box itself.
        If VerificaDato(sender, LM, "Ingrese sólamente números reales positivos") Then
            bAceptar.Enabled = True
        Else
            bAceptar.Enabled = False
        End If

    End Sub

    Private Function VerificaDato(sender As Object, Optional senderGUI As Object = Nothing, Optional strError As String = "") As Boolean

        If senderGUI Is Nothing Then senderGUI = sender

        ' Zero passes; only non-numeric or negative text is rejected.
        If Not IsNumeric(sender.Text) Or Val(sender.Text) < 0 Then
            ControlErroresNumerosIntroducidos.SetError(senderGUI, strError)
            Return False
        Else
            ControlErroresNumerosIntroducidos.SetError(senderGUI, "")
            ' Clearing this control's error is not enough: all three watched controls must be free
            ' of errors.
            If Not ExistenErrores() Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Private Function ExistenErrores()

        If ControlErroresNumerosIntroducidos.GetError(TBEscalaX) <> "" _
            Or ControlErroresNumerosIntroducidos.GetError(TBEscalaY) <> "" _
            Or ControlErroresNumerosIntroducidos.GetError(LM) <> "" _
            Then

            Return True

        Else

            Return False

        End If

    End Function

    Private Sub Msg_Config_Importacion_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Drops every error mark so a reopened form starts clean.
        ControlErroresNumerosIntroducidos.Clear()

    End Sub

    Private Sub DatosConfiguracion_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Load fires on every show, so scaling is guarded to run once per instance.
        If esPrimeraVez Then
            ControlResolucion.EscalarFormulario(Me)

            esPrimeraVez = False
        End If

        If apoyos.Count <> 0 Then
            DGVApoyos.Visible = True
            ' The grid always ends in its empty new row, which keeps no values, so one row per pole
            ' is added before it for filling by index.
            'Se vacía antes, por si el formulario se vuelve a mostrar
            DGVApoyos.Rows.Clear()
            DGVApoyos.Rows.Add(apoyos.Count)
            Call Cargar_Apoyos()
        Else
            DGVApoyos.Visible = False
        End If

    End Sub

    Private Sub Cargar_Apoyos()
        Dim escala As Double

        ' An empty Y box gives a scale of zero, so every height shows 0. Example: a height of
        ' 12000 at scale 0.5 shows 12000*0.5/1000 = 6.
        If TBEscalaY.Text = "" Then
            escala = 0
        Else
            escala = TBEscalaY.Text
        End If
        If apoyos.Count <> 0 Then
            For i As Integer = 0 To apoyos.Count - 1 Step 1
                ' Column 0 shows the pole number starting at 1.
                DGVApoyos.Item(0, i).Value = i + 1
                DGVApoyos.Item(1, i).Value = apoyos(i).GetAltura * escala / 1000
            Next
        End If
    End Sub

End Class
