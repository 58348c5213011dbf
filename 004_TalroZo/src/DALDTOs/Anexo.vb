' Carries an integer id plus a name and description text, with strict typing on.
Option Strict On

Namespace DALDTOs
    Public Class Anexo

        Public Property IdAnexo As Integer
        Public Property Nome As String
        Public Property Descricao As String


    End Class
End Namespace
