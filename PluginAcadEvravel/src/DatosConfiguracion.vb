Public Class DatosConfiguracion
    Private esPrimeraVez As Boolean = True
    Private apoyos As New List(Of cApoyo)

    ''' <summary>
    ''' Call before showing the form; grid rows are created from this list only in Load.
    ''' </summary>
    Public Sub setApoyos(ByVal lista As List(Of cApoyo))
        apoyos = lista
    End Sub

    '::::Verifica que el usuario no haya introducido datos inválidos en las escalas::::
    Private Sub TBEscala_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles TBEscalaY.KeyUp, TBEscalaX.KeyUp
        If VerificaDato(sender, , "Ingrese sólamente números positivos") = True Then
            bAceptar.Enabled = True
            Cargar_Apoyos()
        Else
            bAceptar.Enabled = False
        End If
    End Sub

    Private Sub TBCotaInicial_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles TBCotaInicial.KeyUp
        If VerificaDato(sender, LM, "Ingrese sólamente números reales positivos") = True Then
            bAceptar.Enabled = True
        Else
            bAceptar.Enabled = False
        End If
    End Sub

    '::::Verifica que el dato introducido en la textbox sea un número::::
    Private Function VerificaDato(ByVal sender As Object, Optional ByVal senderGUI As Object = Nothing, _
                                  Optional ByVal strError As String = "") As Boolean
        ' The starting-elevation error is set on label LM, the control ExistenErrores checks for
        ' that field.
        If senderGUI Is Nothing Then senderGUI = sender
        If Not IsNumeric(sender.Text) Or Val(sender.Text) < 0 Then
            ControlErroresNumerosIntroducidos.SetError(senderGUI, strError)
            Return False
        Else
            ControlErroresNumerosIntroducidos.SetError(senderGUI, "")
            ' A valid field still returns False while another field shows an error, so Aceptar
            ' stays disabled until every field passes.
            If Not ExistenErrores() Then Return True
            Return False
        End If
    End Function

    '::::Verifica que no existan errores en ninguna textbox::::
    Private Function ExistenErrores()
        If ControlErroresNumerosIntroducidos.GetError(TBEscalaX) <> "" _
            Or ControlErroresNumerosIntroducidos.GetError(TBEscalaY) <> "" _
            Or ControlErroresNumerosIntroducidos.GetError(LM) <> "" Then Return True
        Return False
    End Function

    '::::Limpia las notificaciones de error al cerrar el formulario::::
    Private Sub Msg_Config_Importacion_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles Me.FormClosing
        ControlErroresNumerosIntroducidos.Clear()
    End Sub

    Private Sub DatosConfiguracion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Scale the form only on its first Load so the scaling is not compounded.
        If esPrimeraVez Then
            ControlResolucion.EscalarFormulario(Me)
            esPrimeraVez = False
        End If
        If apoyos.Count <> 0 Then
            DGVApoyos.Visible = True
            ' User row-adding is left on, so the grid always ends in its empty new row, which keeps
            ' no values; Count rows are added before it for Cargar_Apoyos to fill.
            'Se vacía antes, por si el formulario se vuelve a mostrar
            DGVApoyos.Rows.Clear()
            DGVApoyos.Rows.Add(apoyos.Count)
            Call Cargar_Apoyos()
        Else
            DGVApoyos.Visible = False
        End If
    End Sub

    Private Sub Cargar_Apoyos()
        Dim factor_escala As Double
        If TBEscalaY.Text = "" Then
            factor_escala = 0
        Else
            factor_escala = CDbl(TBEscalaY.Text)
        End If
        If apoyos.Count = 0 Then Exit Sub
        For k As Integer = 0 To apoyos.Count - 1
            DGVApoyos(0, k).Value = k + 1
            ' Height scaled to the vertical scale, e.g. 12 m at 1:250 shows 12 * 250 / 1000 = 3.
            DGVApoyos(1, k).Value = apoyos(k).GetAltura * factor_escala / 1000
        Next
    End Sub
End Class
