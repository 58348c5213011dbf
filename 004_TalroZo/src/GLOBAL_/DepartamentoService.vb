' Splits the teachers into those in one group and those outside it. Two teacher lists from
' ProfessorService are merged, and their keys are checked against the ProfessorGrupo rows for that
' group. Each teacher is then placed by name into one of the two dictionaries of the nested
' Professores result, in name order.
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs

Namespace GLOBAL_
Public Class DepartamentoService

    Public Shared Function GetDocentesParaGrupo(ByVal grupo As String) As Professores
        Dim professores As List(Of DTOProfessores)
        Dim profS As New EnsinoBasico.ProfessorService

        professores = profS.DaListaProfessores(1, True, True, SubSistema.TemProfissional(False))
        professores.AddRange(profS.DaListaProfessores(1, True, False, SubSistema.TemProfissional(False)))
        Dim ids = (From p In professores Select p.PK_Professor).Distinct()
        ' Returning early keeps the membership query from running with an empty In list, so the
        ' caller gets two empty dictionaries.
        If Not ids.Any() Then
            Return New Professores
        End If

        Dim membros = (From pg In DB.Select() _
                                    .From(ProfessorGrupo.Schema) _
                                    .Where(ProfessorGrupo.Columns.Fk_Professor).In(ids) _
                                    .And(ProfessorGrupo.Columns.IdEnumGrupo).IsEqualTo(grupo) _
                                    .ExecuteAsCollection(Of ProfessorGrupoCollection)() _
                       Select pg.Fk_Professor).Distinct()

        Dim np As New Professores

        ' Assigning through the indexer instead of Add means a teacher found in both source lists
        ' is written once rather than throwing on a duplicate key.
        For Each p In professores.FindAll(Function(x As DTOProfessores) membros.Contains(x.PK_Professor)).OrderBy(Function(x) x.Nome)
            np.DoGrupo(p.PK_Professor) = p.Nome
        Next
        For Each p In professores.FindAll(Function(x As DTOProfessores) Not membros.Contains(x.PK_Professor)).OrderBy(Function(x) x.Nome)
            np.ForaDoGrupo(p.PK_Professor) = p.Nome
        Next

        Return np
    End Function

    Public Class Professores
        Public Sub New()
            DoGrupo = New Generic.Dictionary(Of Integer, String)
            ForaDoGrupo = New Generic.Dictionary(Of Integer, String)
        End Sub
        Public Property DoGrupo As Generic.Dictionary(Of Integer, String)
        Public Property ForaDoGrupo As Generic.Dictionary(Of Integer, String)
    End Class

End Class
End Namespace
