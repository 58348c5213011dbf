' Carries one record of ten values, all of them text except the Integer Processo. The date in
' DataNascimento and the two-part postal code therefore arrive as strings, with no parsing or
' checking.
Namespace DALDTOs

    Public Class DTOAlunoParaSASEJPM

        ''' <summary>
        ''' The parameter list takes codpostal4 before codpostal3, and each is stored in the
        ''' property with the matching suffix, whatever order the assignments use.
        ''' </summary>
        Public Sub New(ByVal processo As Integer, ByVal nome As String, ByVal morada As String, ByVal localidade As String, ByVal codpostal4 As String, ByVal codpostal3 As String, ByVal pai As String, ByVal mae As String, ByVal nascimento As String, ByVal sexo As String)
            Me.Processo = processo
            Me.Nome = nome
            Me.Morada = morada
            Me.Localidade = localidade
            Me.CodigoPostal_3 = codpostal3
            Me.CodigoPostal_4 = codpostal4
            Me.Pai = pai
            Me.Mae = mae
            Me.DataNascimento = nascimento
            Me.Sexo = sexo
        End Sub

        Public Property Processo As Integer
        Public Property Nome As String
        Public Property Morada As String
        Public Property Localidade As String

        Public Property CodigoPostal_4 As String
        Public Property CodigoPostal_3 As String
        Public Property Pai As String
        Public Property Mae As String
        Public Property DataNascimento As String
        Public Property Sexo As String


    End Class

End Namespace
