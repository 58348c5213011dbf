''' <summary>
''' Two helpers. IsNineDigits returns True only when the input is exactly nine characters, each from
''' 0 to 9, and otherwise returns False. FirstValue returns the first cell of the first row of a
''' DataTable, or the fallback when there are no rows or that cell is DBNull.
''' </summary>
Module Extensions

    Private Const digits As String = "0123456789"

    Friend Function IsNineDigits(input As String) As Boolean

        ' The length is checked after trimming, but the loop below checks the untrimmed text. A
        ' padded value such as " 123456789" therefore fails on the space.
        If input.Trim().Length <> 9 Then
            Return Nothing
        End If

        For Each c In input
            If digits.Contains(c) = False Then
                Return Nothing
            End If
        Next

        Return True

    End Function

    Public Function FirstValue(Of T)(ByVal dt As DataTable, ByVal ifCant As T) As T

        If dt.Rows.Count = 0 Then
            Return ifCant
        End If

        If dt.Rows(0)(0) Is DBNull.Value Then
            Return ifCant
        End If

        Return dt.Rows(0)(0)

    End Function

End Module
