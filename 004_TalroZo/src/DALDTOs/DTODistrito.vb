' Carries one district row, made up of a numeric key, Codigo_ME and a name, all set by the
' three-argument constructor and writable afterwards without checks.
Namespace DALDTOs

    Public Class DTODistrito

#Region "Propriedades"

        Public Property PK_Distrito() As Integer

        Public Property Codigo_ME() As String

        Public Property Distrito() As String

#End Region

#Region "Construtor"

        Public Sub New(ByVal PKDistrito As Integer, ByVal CodigoME As String, ByVal NomeDistrito As String)

            PK_Distrito = PKDistrito
            Codigo_ME = CodigoME
            Distrito = NomeDistrito

        End Sub

#End Region

    End Class

End Namespace
