' The host's part, played for the plug-in on the host stand-in: it opens a drawing, creates the
' plug-in's start class and initializes it, then reads typed lines. A command name runs its command,
' (name arg ...) calls a Lisp function and prints its result, NEW opens another drawing. After each
' line the host is idle.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Module Host

    Sub Main()
        ' The plug-in assembly is loaded by name, and Methods later scans its types for commands
        ' and Lisp functions.
        Dim plugin As Assembly = Assembly.Load("App")
        ' A drawing is opened before Initialize so that the plug-in finds an active document. Its
        ' DocumentCreated fires before Initialize, so handlers the plug-in attaches there never
        ' see this first drawing.
        Application.DocumentManager.Add()
        Dim start As ExtensionApplicationAttribute = plugin.GetCustomAttribute(Of ExtensionApplicationAttribute)()
        CType(Activator.CreateInstance(start.Type), IExtensionApplication).Initialize()
        ' Idle is raised once after Initialize, as the host would, so that work the plug-in leaves
        ' for Idle runs before the first prompt.
        Core.Application.RaiseIdle()

        Console.Write(vbLf & "Command: ")
        Dim line As String = Console.ReadLine()
        ' The loop ends only when ReadLine returns Nothing at the end of input.
        While line IsNot Nothing
            line = line.Trim()
            Try
                ' A leading parenthesis is checked first, so a Lisp call is never taken for a
                ' command. NEW is matched before the command lookup, so a plug-in command named
                ' NEW is never reached. A blank line only prompts again.
                If line.StartsWith("(") Then
                    CallLisp(plugin, line)
                ElseIf line.Equals("NEW", StringComparison.OrdinalIgnoreCase) Then
                    Application.DocumentManager.Add()
                ElseIf line <> "" Then
                    RunCommand(plugin, line)
                End If
            Catch ex As TargetInvocationException
                ' MethodInfo.Invoke wraps what a plug-in method throws, so the inner message is
                ' printed. Other exceptions, such as a bad number in CallLisp, end Main.
                Console.WriteLine("; error: " & ex.InnerException.Message)
            End Try
            ' Idle follows every line, including blank and failed ones.
            Core.Application.RaiseIdle()
            Console.Write(vbLf & "Command: ")
            line = Console.ReadLine()
        End While
    End Sub

    Private Function Methods(ByVal plugin As Assembly) As IEnumerable(Of MethodInfo)
        ' GetMethods returns the public methods of each type, static and instance, inherited ones
        ' included.
        Return plugin.GetTypes().SelectMany(Function(t) t.GetMethods())
    End Function

    Private Sub RunCommand(ByVal plugin As Assembly, ByVal name As String)
        For Each method As MethodInfo In Methods(plugin)
            Dim command As CommandMethodAttribute = method.GetCustomAttribute(Of CommandMethodAttribute)()
            If command IsNot Nothing AndAlso command.GlobalName.Equals(name, StringComparison.OrdinalIgnoreCase) Then
                ' A static method runs without an instance. An instance method gets a new object
                ' from the parameterless constructor on each call, so no instance state lasts
                ' between calls. The first match wins.
                method.Invoke(If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType)), Nothing)
                Return
            End If
        Next
        Console.WriteLine("Unknown command """ & name & """.")
    End Sub

    ''' <summary>
    ''' Arguments may be strings, integers, T and nil; none at all passes Nothing.
    ''' </summary>
    Private Sub CallLisp(ByVal plugin As Assembly, ByVal line As String)
        ' A token is either a quoted run with its quotes or a run without spaces or parentheses.
        ' For example, (foo "a b" 3 nil) gives foo, "a b", 3 and nil.
        Dim tokens As String() = Regex.Matches(line, """[^""]*""|[^\s()]+").Cast(Of Match)().Select(Function(m) m.Value).ToArray()
        Dim values As New List(Of TypedValue)
        For Each token As String In tokens.Skip(1)
            If token.StartsWith("""") Then
                values.Add(New TypedValue(LispDataType.Text, token.Trim(""""c)))
            ElseIf token.Equals("T", StringComparison.OrdinalIgnoreCase) Then
                values.Add(New TypedValue(LispDataType.T_atom))
            ElseIf token.Equals("nil", StringComparison.OrdinalIgnoreCase) Then
                values.Add(New TypedValue(LispDataType.Nil))
            Else
                ' Any other token must convert to a Short: x or 40000 throws, and the main loop
                ' does not catch that.
                values.Add(New TypedValue(LispDataType.Int16, CShort(token)))
            End If
        Next
        Dim args As ResultBuffer = If(values.Count = 0, Nothing, New ResultBuffer(values.ToArray()))

        For Each method As MethodInfo In Methods(plugin)
            Dim lisp As LispFunctionAttribute = method.GetCustomAttribute(Of LispFunctionAttribute)()
            If lisp IsNot Nothing AndAlso lisp.GlobalName.Equals(tokens(0), StringComparison.OrdinalIgnoreCase) Then
                Dim instance As Object = If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType))
                Console.WriteLine(ToLisp(method.Invoke(instance, New Object() {args})))
                Return
            End If
        Next
        Console.WriteLine("; error: no function definition: " & tokens(0))
    End Sub

    Private Function ToLisp(ByVal result As Object) As String
        If TypeOf result Is ResultBuffer Then
            ' A buffer prints as a parenthesized list of its values, each converted the same way.
            ' For example, Text a and Int16 3 give ("a" 3).
            Return "(" & String.Join(" ", CType(result, ResultBuffer).AsArray().Select(Function(v) ToLisp(v))) & ")"
        ElseIf TypeOf result Is TypedValue Then
            Dim value As TypedValue = result
            Select Case value.TypeCode
                Case LispDataType.Nil
                    Return "nil"
                Case LispDataType.T_atom
                    Return "T"
                Case LispDataType.Text
                    Return """" & value.Value & """"
                Case Else
                    ' Other type codes print their value as is, so Int16 3 gives 3.
                    Return Convert.ToString(value.Value)
            End Select
        End If
        ' Nothing prints as nil, and any other object prints by its ToString.
        Return If(result Is Nothing, "nil", result.ToString())
    End Function
End Module
