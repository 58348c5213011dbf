Imports TalroZo.DALDTOs

Namespace DALDTOsSASE
''' <summary>
''' Orders the social services' application lists by the pupil's name, as the transport lists are ordered
''' (ComparadorDTOFichasTransporte): an empty name first.
''' </summary>
Public Class ComparadorDTOListasCandidaturas
    Implements IComparer(Of DTOCandidatura)
    Public Function Compare(ByVal x As DTOCandidatura, ByVal y As DTOCandidatura) As Integer Implements IComparer(Of DTOCandidatura).Compare
        Return String.Compare(If(x.Nome_Aluno, ""), If(y.Nome_Aluno, ""), StringComparison.CurrentCulture)
    End Function
End Class

''' <summary>
''' Orders the items of the social services' combo boxes (schools, classes, years) by the text shown.
''' </summary>
Public Class ComparadorDTOGenericoComboBoxListas
    Implements IComparer(Of DTOGenericoComboBoxListas)
    Public Function Compare(ByVal x As DTOGenericoComboBoxListas, ByVal y As DTOGenericoComboBoxListas) As Integer Implements IComparer(Of DTOGenericoComboBoxListas).Compare
        Return String.Compare(If(x.Descricao_Valor, ""), If(y.Descricao_Valor, ""), StringComparison.CurrentCulture)
    End Function
End Class
End Namespace
