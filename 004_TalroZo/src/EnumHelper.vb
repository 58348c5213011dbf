''' <summary>
''' Turns enum members into display text, taking the text from a DescriptionAttribute on the
''' member's field and falling back to the member name when there is none. GetDescription does the
''' lookup. GetDescriptionById and the three As* methods turn integers into enum instances with
''' Enum.ToObject and pass each one through GetDescription. The As* methods walk Enum.GetValues and
''' return the same key/text pairs as a Dictionary, as a two-column DataTable, or as texts alone in
''' a string array.
''' </summary>
Public Class EnumHelper

    ''' <summary>
    ''' Format template shared by both throwing paths: {0} receives the offending value, {1} the
    ''' full name of the enum type.
    ''' </summary>
    Private Const NOT_FOUND As String = "O valor {0} não existe na enumeração {1}."

    Public Shared Function GetDescription( _
       ByVal value As [Enum]) As String

        ' The field is found by the member's name, so a value with no named member (ToString then
        ' gives digits) finds no field and leads to the throw below.
        Dim fi As Reflection.FieldInfo =
           value.GetType().GetField(value.ToString())

        If fi Is Nothing Then
            Dim msg As String =
               String.Format(NOT_FOUND, value.ToString(),
                             value.GetType().ToString())
            Throw New ArgumentOutOfRangeException(msg)
        End If

        ' Attributes are read with inherit set to False, so only a DescriptionAttribute placed
        ' directly on the enum field counts.
        Dim attributes() As ComponentModel.DescriptionAttribute =
           CType(fi.GetCustomAttributes(
                    GetType(ComponentModel.DescriptionAttribute),
                    False),
           ComponentModel.DescriptionAttribute())

        ' When several descriptions are present, only the first one returned is used.
        If attributes.Length > 0 Then
            Return attributes(0).Description
        Else
            Return value.ToString()
        End If

    End Function

    Public Shared Function GetDescriptionById(Of T)(ByVal value As Integer) As String
        Dim type As Type = GetType(T)
        ' The check runs before conversion so that undefined numbers fail with the same message
        ' GetDescription uses; Enum.IsDefined itself throws if T is not an enum or the Integer
        ' does not match the enum's underlying type.
        If Not [Enum].IsDefined(type, value) Then
            Dim msg As String =
         String.Format(NOT_FOUND, value.ToString(),
                       type.ToString())
            Throw New ArgumentOutOfRangeException(msg)
        End If

        Dim e = DirectCast([Enum].ToObject(type, value), [Enum])
        Return GetDescription(e)
    End Function

    Public Shared Function AsDictionary(Of T)() As Dictionary(Of Integer, String)
        Dim type As Type = GetType(T)
        Dim dictionary As New Dictionary(Of Integer, String)()
        ' Each boxed enum value is converted to Integer; two members sharing one number would make
        ' dictionary.Add throw on the duplicate key.
        For Each value As Integer In [Enum].GetValues(type)
            Dim e = DirectCast([Enum].ToObject(type, value), [Enum])
            dictionary.Add(value, GetDescription(e))
        Next
        Return dictionary
    End Function

    Public Shared Function AsDataTable(Of T)() As DataTable
        Dim type As Type = GetType(T)
        Dim dt As New DataTable()
        ' Fixed column names Key (Integer) and Value (String) hold the numeric value and its
        ' description.
        dt.Columns.Add("Key", GetType(Integer))
        dt.Columns.Add("Value", GetType(String))

        For Each value As Integer In [Enum].GetValues(type)
            Dim e = DirectCast([Enum].ToObject(type, value), [Enum])
            dt.Rows.Add(value, GetDescription(e))
        Next
        Return dt
    End Function

    Public Shared Function AsArray(Of T)() As String()
        Dim type As Type = GetType(T)
        ' Starts as a zero-length array and grows by one slot per member, so an enum with no
        ' members yields an empty array and element order follows Enum.GetValues.
        Dim items As String() = New String(-1) {}
        Dim index As Integer = 0
        For Each value As Integer In [Enum].GetValues(type)
            Array.Resize(items, index + 1)

            Dim e = DirectCast([Enum].ToObject(type, value), [Enum])
            items(index) = GetDescription(e)
            index += 1
        Next
        Return items
    End Function


End Class
