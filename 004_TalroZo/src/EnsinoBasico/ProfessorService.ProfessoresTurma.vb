Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' The teachers of a regular class (its offerings' teachers, as ProfessorServiceNovoLayout lists them), one
        ''' each, with name and phone from their identification record; teachers with none are left out.
        ''' </summary>
        Public Function DaListaProfessoresTurma(pkTurma As Integer) As List(Of BriteRix.DALDTOs.DTOProfessores)
            Dim ids As List(Of Integer) = New ProfessorServiceNovoLayout().DaListaProfessoresTurma(pkTurma).Select(Function(p) p.FK_Professor).Distinct.ToList
            Dim hash = UtilService.DaIdentProfs(ids)
            Return ids.Where(Function(id) hash.ContainsKey(id)).
                Select(Function(id) New BriteRix.DALDTOs.DTOProfessores With {.PK_Professor = id, .Nome = hash(id).Nome, .Telefone = hash(id).Telefone}).ToList
        End Function

    End Class
End Namespace
