' Holds one domain or area assessment for a grade line, with names, descriptions, a value as text,
' a positive flag and a display order.
Namespace DALDTOs
Public Class DTOSintesesParametrosDominiosAvaliacao
    Public Property PK_ProfessorSinteseDominioAvaliacao As Integer
    Public Property FK_LinhaMatriculaNota As Integer
    Public Property FK_AreaParametroCurriculoDisciplina As Integer
    Public Property Nome_Dominio As String
    Public Property Descricao_Avaliacao As String
    Public Property Tipo_E_Dominio As Boolean
    Public Property Valor_Avaliacao As String
    Public Property Positiva_Avaliacao As Boolean
    Public Property Nome_Area As String
    Public Property Descricao_Avaliacao_Area As String
    Public Property Ordem As Integer
    Public Property IdDisciplina As Integer
    Public Property IdGrupo As Integer
    Public Property IdDominio As Integer
    Public Property IdParametro As Integer
    Public Property Sintese As String

    ''' <summary>
    ''' Argument order does not follow property order: nomeArea comes before nota, and notaDominio
    ''' is stored in Descricao_Avaliacao_Area, so positional callers must match this list exactly.
    ''' </summary>
    Public Sub New(PKProfessorSinteseDominioAvaliacao As Integer, fkLinhaMatriculaNota As Integer, FKAreaParametroCurriculoDisciplina As Integer, NomeDominio As String, DescricaoAvaliacao As String, TipoEDominio As Boolean, nomeArea As String, nota As String, positiva As Boolean, notaDominio As String, ordem As Integer)
        Me.PK_ProfessorSinteseDominioAvaliacao = PKProfessorSinteseDominioAvaliacao
        Me.FK_LinhaMatriculaNota = fkLinhaMatriculaNota
        Me.FK_AreaParametroCurriculoDisciplina = FKAreaParametroCurriculoDisciplina
        Me.Nome_Dominio = NomeDominio
        Me.Descricao_Avaliacao = DescricaoAvaliacao
        Me.Tipo_E_Dominio = TipoEDominio
        Me.Nome_Area = nomeArea
        Me.Descricao_Avaliacao_Area = notaDominio
        Me.Valor_Avaliacao = nota
        Me.Positiva_Avaliacao = positiva
        ' Me is needed because ordem differs from Ordem only by case; the four Id properties and
        ' Sintese are not set here and keep 0 or Nothing until assigned.
        Me.Ordem = ordem
    End Sub

End Class
End Namespace
