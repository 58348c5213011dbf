' Runs one public method of a services assembly (009's BriteRix, or any other) and prints its result as JSON.
' Usage: Services.exe <assembly> <type> <method> [args...]
'   <assembly>  an assembly name beside the program (BriteRix) or the path of a .dll
'   <type>      the type's full name or its end after a dot (DAL.UtilService, ENESService)
'   <method>    a public method; an instance method runs on a new instance (public constructor without arguments)
'   [args...]   one text per parameter, read as the parameter's type: numbers and dates in the invariant culture
'               (2024-04-17), Boolean true/false, an enum by name or number, a list or array as comma-separated
'               values; trailing optional parameters may be left out.
' The data classes and services find their databases by the connection strings of Services.exe.config.
Imports System.Globalization
Imports System.Reflection
Imports ServiceStack
Imports ServiceStack.Text

Module Program

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("Usage: Services <assembly> <type> <method> [args...]")
            Return 2
        End If
        Try
            Dim asm As Assembly = LoadAssembly(args(0))
            Dim t As Type = FindType(asm, args(1))
            Dim callArgs As String() = args.Skip(3).ToArray()
            Dim m As MethodInfo = Nothing
            Dim values As Object() = Nothing
            FindMethod(t, args(2), callArgs, m, values)
            Dim target As Object = If(m.IsStatic, Nothing, Activator.CreateInstance(t))
            Dim result As Object = m.Invoke(target, values)
            JsConfig.DateHandler = DateHandler.ISO8601
            Console.WriteLine(If(m.ReturnType Is GetType(Void), "null", ToJson(result)))
            Return 0
        Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
            Console.Error.WriteLine(ex.InnerException.GetType().FullName & ": " & ex.InnerException.Message)
            Return 1
        Catch ex As ArgumentException
            Console.Error.WriteLine(ex.Message)
            Return 2
        End Try
    End Function

    Function LoadAssembly(name As String) As Assembly
        If name.EndsWith(".dll", StringComparison.OrdinalIgnoreCase) OrElse name.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
            Return Assembly.LoadFrom(IO.Path.GetFullPath(name))
        End If
        Return Assembly.Load(name)
    End Function

    Function FindType(asm As Assembly, name As String) As Type
        Dim exact As Type = asm.GetType(name, False, True)
        If exact IsNot Nothing Then Return exact
        Dim found = asm.GetTypes().Where(Function(x) x.IsPublic OrElse x.IsNestedPublic) _
                                  .Where(Function(x) x.FullName.Replace("+"c, "."c).EndsWith("." & name, StringComparison.OrdinalIgnoreCase)).ToList()
        If found.Count = 0 Then Throw New ArgumentException("No public type " & name & " in " & asm.GetName().Name & ".")
        If found.Count > 1 Then Throw New ArgumentException("Type " & name & " is ambiguous: " & String.Join(", ", found.Select(Function(x) x.FullName)) & ".")
        Return found(0)
    End Function

    ''' <summary>
    ''' The public method of that name whose parameters take the texts given (the one with fewest parameters left to
    ''' their defaults when several do), with the texts read as its parameters' types.
    ''' </summary>
    Sub FindMethod(t As Type, name As String, texts As String(), ByRef method As MethodInfo, ByRef values As Object())
        Dim candidates = t.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.FlattenHierarchy) _
                          .Where(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase) AndAlso Not x.ContainsGenericParameters) _
                          .OrderBy(Function(x) x.GetParameters().Length).ToList()
        If candidates.Count = 0 Then Throw New ArgumentException("No public method " & name & " in " & t.FullName & " (generic methods are not run).")
        Dim reasons As New List(Of String)
        For Each m In candidates
            Dim ps = m.GetParameters()
            If texts.Length > ps.Length OrElse Not ps.Skip(texts.Length).All(Function(p) p.IsOptional) Then
                reasons.Add(Signature(m) & ": takes " & ps.Count(Function(p) Not p.IsOptional) & " to " & ps.Length & " arguments")
                Continue For
            End If
            Try
                Dim v(ps.Length - 1) As Object
                For i As Integer = 0 To ps.Length - 1
                    v(i) = If(i < texts.Length, Convert(texts(i), ps(i).ParameterType), ps(i).DefaultValue)
                Next
                method = m
                values = v
                Return
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is InvalidCastException
                reasons.Add(Signature(m) & ": " & ex.Message)
            End Try
        Next
        Throw New ArgumentException("No overload of " & t.FullName & "." & name & " takes these arguments:" & Environment.NewLine & "  " & String.Join(Environment.NewLine & "  ", reasons))
    End Sub

    Function Signature(m As MethodInfo) As String
        Return m.Name & "(" & String.Join(", ", m.GetParameters().Select(Function(p) p.ParameterType.Name & " " & p.Name)) & ")"
    End Function

    ''' <summary>One argument text as a value of the parameter's type.</summary>
    Function Convert(text As String, type As Type) As Object
        If type.IsByRef Then type = type.GetElementType()
        Dim inner As Type = Nullable.GetUnderlyingType(type)
        If inner IsNot Nothing Then Return If(text = "" OrElse text.Equals("null", StringComparison.OrdinalIgnoreCase), Nothing, Convert(text, inner))
        If type Is GetType(String) OrElse type Is GetType(Object) Then Return text
        If type.IsEnum Then Return [Enum].Parse(type, text, True)
        If type Is GetType(Date) Then Return Date.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
        If type Is GetType(Boolean) Then Return Boolean.Parse(text)
        If type Is GetType(Guid) Then Return Guid.Parse(text)
        If type.IsArray Then
            Dim items = SplitList(text).Select(Function(s) Convert(s, type.GetElementType())).ToArray()
            Dim arr = Array.CreateInstance(type.GetElementType(), items.Length)
            Array.Copy(items, arr, items.Length)
            Return arr
        End If
        ' List(Of T), and the interfaces a List(Of T) gives (IEnumerable(Of T), IList(Of T), ...).
        If type.IsGenericType AndAlso type.GetGenericArguments().Length = 1 Then
            Dim item As Type = type.GetGenericArguments()(0)
            Dim listType As Type = GetType(List(Of )).MakeGenericType(item)
            If type.IsAssignableFrom(listType) Then
                Dim list = CType(Activator.CreateInstance(listType), IList)
                For Each s In SplitList(text)
                    list.Add(Convert(s, item))
                Next
                Return list
            End If
        End If
        If GetType(IConvertible).IsAssignableFrom(type) Then Return System.Convert.ChangeType(text, type, CultureInfo.InvariantCulture)
        Throw New ArgumentException("cannot read """ & text & """ as " & type.Name)
    End Function

    Function SplitList(text As String) As IEnumerable(Of String)
        Return text.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "")
    End Function

    ''' <summary>The result as indented JSON; data sets and tables as their rows (column name to value); a stream as its bytes; Nothing as null.</summary>
    Function ToJson(result As Object) As String
        If result Is Nothing Then Return "null"
        Return JsonSerializer.SerializeToString(Plain(result)).IndentJson()
    End Function

    Function Plain(value As Object) As Object
        If TypeOf value Is DataSet Then
            Return CType(value, DataSet).Tables.Cast(Of DataTable)().ToDictionary(Function(t) t.TableName, Function(t) Plain(t))
        End If
        If TypeOf value Is DataTable Then
            Dim table = CType(value, DataTable)
            Return table.Rows.Cast(Of DataRow)().Select(Function(r) table.Columns.Cast(Of DataColumn)().ToDictionary(Function(c) c.ColumnName, Function(c) If(r.IsNull(c), Nothing, r(c)))).ToList()
        End If
        If TypeOf value Is IO.Stream Then
            Dim stream = CType(value, IO.Stream)
            If stream.CanSeek Then stream.Position = 0
            Using bytes As New IO.MemoryStream()
                stream.CopyTo(bytes)
                Return bytes.ToArray()
            End Using
        End If
        Return value
    End Function

End Module
