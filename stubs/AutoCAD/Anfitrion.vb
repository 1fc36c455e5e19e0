' Sustituto de AutoCAD, el programa anfitrión: no es AutoCAD. Carga el plug-in como lo hace NETLOAD
' y le da una línea de comandos en la consola. Los comandos propios de AutoCAD (QSAVE, SAVEAS, CLOSE,
' _CUILOAD, _CUIUNLOAD, QUIT y AutoLISP setvar/princ) están en su forma más simple: no hay archivos de
' dibujo ni menús reales.
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Public NotInheritable Class Anfitrion
    Private Shared ReadOnly comandos As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly comandosAnfitrion As String() = {"QSAVE", "SAVEAS", "CLOSE", "CUILOAD", "CUIUNLOAD", "QUIT"}
    'Una instancia de la clase de comandos por documento, que guarda su estado entre comandos
    Private Shared ReadOnly instancias As New Dictionary(Of Tuple(Of Document, Type), Object)
    Private Shared ReadOnly menusCargados As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private Shared terminar As Boolean

    Private Sub New()
    End Sub

    ''' <summary>
    ''' NETLOAD: registra los métodos del ensamblado marcados con CommandMethod.
    ''' </summary>
    Public Shared Sub CargarEnsamblado(ruta As String)
        For Each tipo In Assembly.LoadFrom(ruta).GetTypes()
            For Each metodo In tipo.GetMethods()
                Dim atributo = metodo.GetCustomAttribute(Of CommandMethodAttribute)()
                If atributo IsNot Nothing Then comandos(atributo.GlobalName) = metodo
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lista las entidades del dibujo activo y lee comandos de la consola hasta QUIT, CLOSE o el fin de
    ''' la entrada. Lo enviado con SendStringToExecute se lee antes que la consola.
    ''' </summary>
    Public Shared Sub LineaDeComandos()
        Console.WriteLine("Entidades del dibujo (handle, tipo, capa):")
        For Each entidad In Application.DocumentManager.MdiActiveDocument.Database.EntidadesEspacioModelo()
            Console.WriteLine(String.Format("  {0,-4} {1,-11} {2,-15} {3}", entidad.ObjectId, entidad.GetRXClass().DxfName, entidad.GetType().Name, entidad.Layer))
        Next
        terminar = False
        Do Until terminar
            Console.Write(vbLf & "Comando: ")
            Dim texto = Application.DocumentManager.MdiActiveDocument.LeerEntrada()
            If texto Is Nothing Then Exit Do
            texto = texto.Trim()
            If texto.StartsWith("(") Then
                EvaluarLisp(texto)
            ElseIf texto <> "" Then
                EjecutarComando(texto)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Ejecuta un comando en el documento activo entre los eventos CommandWillStart y CommandEnded.
    ''' </summary>
    Public Shared Sub EjecutarComando(nombre As String)
        Dim documento = Application.DocumentManager.MdiActiveDocument
        Dim nombreGlobal = nombre.TrimStart("_"c, "."c).ToUpperInvariant()
        If Not comandos.ContainsKey(nombreGlobal) AndAlso Not comandosAnfitrion.Contains(nombreGlobal) Then
            Console.WriteLine(String.Format("Comando desconocido ""{0}"".", nombre))
            Return
        End If
        documento.AvisarInicioComando(nombreGlobal)
        Select Case nombreGlobal
            Case "QSAVE", "SAVEAS"
                Console.WriteLine("Dibujo guardado (el sustituto no escribe archivos de dibujo).")
            Case "CLOSE"
                Console.WriteLine("Dibujo cerrado.")
                terminar = True
            Case "QUIT"
                terminar = True
            Case "CUILOAD"
                Console.Write("Archivo de menú: ")
                Dim archivo = documento.LeerEntrada()
                If IO.File.Exists(archivo) Then
                    menusCargados.Add(IO.Path.GetFileNameWithoutExtension(archivo.Replace("\"c, "/"c)))
                    Console.WriteLine(String.Format("Menú {0} cargado.", archivo))
                Else
                    Console.WriteLine(String.Format("No se encuentra el archivo de menú {0}.", archivo))
                End If
            Case "CUIUNLOAD"
                Console.Write("Grupo de menús: ")
                Dim grupo = documento.LeerEntrada()
                If menusCargados.Remove(grupo) Then
                    Console.WriteLine(String.Format("Menú {0} descargado.", grupo))
                Else
                    Console.WriteLine(String.Format("El grupo de menús {0} no está cargado.", grupo))
                End If
            Case Else
                Dim metodo = comandos(nombreGlobal)
                Dim instancia As Object = Nothing
                If Not metodo.IsStatic Then
                    Dim clave = Tuple.Create(documento, metodo.DeclaringType)
                    If Not instancias.TryGetValue(clave, instancia) Then
                        instancia = Activator.CreateInstance(metodo.DeclaringType)
                        instancias(clave) = instancia
                    End If
                End If
                Try
                    metodo.Invoke(instancia, Nothing)
                Catch ex As TargetInvocationException
                    Console.WriteLine("Excepción no controlada en el comando: " & ex.InnerException.Message)
                End Try
        End Select
        documento.AvisarFinComando(nombreGlobal)
    End Sub

    'AutoLISP en su forma más simple: (setvar "NOMBRE" valor) y (princ)
    Private Shared Sub EvaluarLisp(texto As String)
        For Each expresion As Match In Regex.Matches(texto, "\(([^()]*)\)")
            Dim elementos = Regex.Matches(expresion.Groups(1).Value, """([^""]*)""|([^\s""]+)").Cast(Of Match)().
                Select(Function(m) If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)).ToArray()
            If elementos.Length = 3 AndAlso elementos(0).Equals("setvar", StringComparison.OrdinalIgnoreCase) Then
                Dim numero As Short
                Application.SetSystemVariable(elementos(1), If(Short.TryParse(elementos(2), numero), CObj(numero), elementos(2)))
            ElseIf Not (elementos.Length = 1 AndAlso elementos(0).Equals("princ", StringComparison.OrdinalIgnoreCase)) Then
                Console.WriteLine("; error: expresión AutoLISP no admitida: " & expresion.Value)
            End If
        Next
    End Sub
End Class
