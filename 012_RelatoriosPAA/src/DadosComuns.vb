''' <summary>
''' The school's data that every report shows (Utils.SetDadosComuns puts it in the items named
''' txtNomeEscola, pbLogo..., txtTelfEscola, ...); the program sets it once.
''' </summary>
Public NotInheritable Class DadosComuns
    Private Sub New()
    End Sub

    Public NotInheritable Class Escola
        Private Sub New()
        End Sub
        Public Shared Property Nome As String
        Public Shared Property Morada As String
        Public Shared Property Telefone As String
        Public Shared Property Fax As String
        Public Shared Property Email As String
        Public Shared Property ImagemCentro As System.Drawing.Image
        Public Shared Property ImagemEsquerda As System.Drawing.Image
        Public Shared Property ImagemDireita As System.Drawing.Image
    End Class
End Class
