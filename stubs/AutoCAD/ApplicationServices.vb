' Sustituto de la API gestionada de AutoCAD (Autodesk.AutoCAD.ApplicationServices): no es AutoCAD,
' sólo los miembros que llama el plug-in. Los diálogos son los formularios reales; la pantalla no se
' dibuja (no hay motor gráfico).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace ApplicationServices

    Public NotInheritable Class Application
        Private Shared ReadOnly variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"CMDECHO", 1S}, {"FILEDIA", 1S}}

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection

        ''' <summary>
        ''' Shows the form with ShowDialog and no owner window, unlike AutoCAD, which makes its main
        ''' window the owner of the modal dialog.
        ''' </summary>
        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            Return formToShow.ShowDialog()
        End Function

        Public Shared Sub UpdateScreen()
        End Sub

        Public Shared Function GetSystemVariable(name As String) As Object
            If Not variables.ContainsKey(name) Then Throw New ArgumentException("Variable de sistema desconocida: " & name)
            Return variables(name)
        End Function

        ''' <summary>
        ''' Stores a value of any type under a known name, unlike AutoCAD, which rejects a value of
        ''' the wrong type for the variable.
        ''' </summary>
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            If Not variables.ContainsKey(name) Then Throw New ArgumentException("Variable de sistema desconocida: " & name)
            variables(name) = value
        End Sub
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document
        Public Property DocumentActivationEnabled As Boolean = True
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)

    Public Class CommandEventArgs
        Inherits EventArgs

        Public ReadOnly Property GlobalCommandName As String

        Friend Sub New(globalCommandName As String)
            Me.GlobalCommandName = globalCommandName
        End Sub
    End Class

    Public Class DocumentLock
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Private ReadOnly pendiente As New Queue(Of String)
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler

        Public Sub New(database As Database)
            Me.Database = database
            Editor = New Editor(Me)
        End Sub

        ''' <summary>
        ''' The returned lock locks nothing and its Dispose does nothing, unlike AutoCAD, which
        ''' keeps the document locked until the lock is disposed.
        ''' </summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function

        ''' <summary>
        ''' Deja el texto en la línea de comandos como si se tecleara: un espacio o un salto de línea
        ''' hacen de Intro, salvo entre comillas o paréntesis (AutoLISP).
        ''' </summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Dim entrada As New Text.StringBuilder
            Dim parentesis As Integer = 0
            Dim entreComillas As Boolean = False
            For Each caracter As Char In command
                If caracter = """"c Then entreComillas = Not entreComillas
                If Not entreComillas AndAlso caracter = "("c Then parentesis += 1
                If Not entreComillas AndAlso caracter = ")"c Then parentesis -= 1
                If (caracter = " "c OrElse caracter = vbLf OrElse caracter = vbCr) AndAlso parentesis = 0 AndAlso Not entreComillas Then
                    If entrada.Length > 0 Then pendiente.Enqueue(entrada.ToString())
                    entrada.Clear()
                Else
                    entrada.Append(caracter)
                End If
            Next
            If entrada.Length > 0 Then pendiente.Enqueue(entrada.ToString())
        End Sub

        'Lo enviado con SendStringToExecute se lee antes que la consola
        Friend Function LeerEntrada() As String
            If pendiente.Count = 0 Then Return Console.ReadLine()
            Dim texto = pendiente.Dequeue()
            Console.WriteLine(texto)
            Return texto
        End Function

        Friend Sub AvisarInicioComando(nombre As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(nombre))
        End Sub

        Friend Sub AvisarFinComando(nombre As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(nombre))
        End Sub
    End Class

End Namespace
