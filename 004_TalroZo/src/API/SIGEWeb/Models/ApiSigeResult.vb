' Carries an ok flag and a message, made through the shared FromOk and FromError factories and
' convertible to a ValidationResult. No constructor or factory sets HttpStatusCode, so it stays 0
' unless assigned.
Imports MilaLia.Core


Namespace API.SIGEWeb.Models

    Public Class ApiSigeResult

        Public Property Ok As Boolean
        Public Property Message As String
        Public Property HttpStatusCode As Integer

        Public Sub New()

        End Sub

        Public Sub New(ok As Boolean, msg As String)
            Me.Ok = ok
            Me.Message = msg
        End Sub

        Public Overrides Function ToString() As String

            ' An empty or Nothing message prints as "-", so FromError("") gives "Result => Ok:
            ' False, Message: -".
            Return "Result => Ok: " & Ok & ", Message: " & If(String.IsNullOrEmpty(Message), "-", Message)

        End Function

        Public Shared Function FromOk(ByVal msg As String) As ApiSigeResult

            Return New ApiSigeResult(True, msg)

        End Function

        Public Shared Function FromOk() As ApiSigeResult

            Return FromOk("")

        End Function

        Public Shared Function FromError(ByVal msg As String) As ApiSigeResult

            Return New ApiSigeResult(False, msg)

        End Function

        ''' <summary>
        ''' Reads res.Ok directly, so passing Nothing throws NullReferenceException.
        ''' </summary>
        Public Shared Function ToValidationResult(ByVal res As ApiSigeResult) As ValidationResult

            Return New ValidationResult(res.Ok, res.Message)

        End Function

        Public Shared Function ToValidationResult(ByVal valid As Boolean, infoMsg As String) As ValidationResult

            Return New ValidationResult(valid, infoMsg)

        End Function

    End Class

End Namespace
