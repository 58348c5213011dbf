' Holds one assessment of a curriculum parameter tied to a grade line: the parameter name, the
' assessment text, the value as text and whether it counts as positive.
Namespace DALDTOs
Public Class DTOSintesesParametrosAvaliacao

    Public Property PK_ProfessorSinteseAvaliacao As Integer
    Public Property FK_LinhaMatriculaNota As Integer
    Public Property FK_ParametroCurriculoDisciplina As Integer
    Public Property Parametro As String
    Public Property Descricao_Avaliacao As String
    Public Property Valor_Avaliacao As String
    Public Property Positiva_Avaliacao As Boolean
    Public Property Sintese As String

    ''' <summary>
    ''' Sets seven of the eight properties; Sintese is not a parameter, so it stays Nothing until
    ''' assigned later.
    ''' </summary>
    Public Sub New(PKProfessorSinteseAvaliacao As Integer, fkLinhaMatriculaNota As Integer, FKParametroCurriculoDisciplina As Integer, NomeParametro As String, DescricaoAvaliacao As String, nota As String, positiva As Boolean)
        Me.PK_ProfessorSinteseAvaliacao = PKProfessorSinteseAvaliacao
        Me.FK_LinhaMatriculaNota = fkLinhaMatriculaNota
        Me.FK_ParametroCurriculoDisciplina = FKParametroCurriculoDisciplina
        Me.Parametro = NomeParametro
        Me.Descricao_Avaliacao = DescricaoAvaliacao
        Me.Valor_Avaliacao = nota
        Me.Positiva_Avaliacao = positiva
    End Sub

End Class
End Namespace
