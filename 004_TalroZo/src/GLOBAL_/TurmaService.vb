Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    ''' <summary>
    ''' What the regular and the professional classes share.
    ''' </summary>
    Partial Public Class TurmaService

        ''' <summary>
        ''' The class director and the secretary of each class, with their names: professional classes
        ''' (doProfissional) from the professional data, the others from the regular data. Classes not found are left out.
        ''' </summary>
        Public Shared Function GetProfessoresDTSecretariosByIdsTurmas(doProfissional As Boolean, idsTurmas As IEnumerable(Of Integer)) As List(Of DALDTOs.DTODiretorTurmaSecretario)
            Dim res As New List(Of DALDTOs.DTODiretorTurmaSecretario)
            Dim ids = idsTurmas.Distinct().ToList()
            If ids.Count = 0 Then Return res

            Dim dt As DataTable
            If doProfissional Then
                dt = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Pk_Turma, BriteRix.DAL.Turma.Columns.Fk_ProfessorDirectorTurma, BriteRix.DAL.Turma.Columns.Fk_ProfessorSecretario) _
                     .From(BriteRix.DAL.Turma.Schema).Where(BriteRix.DAL.Turma.Columns.Pk_Turma).In(ids).ExecuteDataSet().Tables(0)
            Else
                dt = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma, InovarDal.DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma, InovarDal.DALENSINOBASICO.Turma.Columns.Fk_ProfessorSecretario) _
                     .From(InovarDal.DALENSINOBASICO.Turma.Schema).Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).In(ids).ExecuteDataSet().Tables(0)
            End If

            Dim profs = dt.Rows.Cast(Of DataRow).SelectMany(Function(r) {r.Try("Fk_ProfessorDirectorTurma", 0), r.Try("Fk_ProfessorSecretario", 0)}).Where(Function(p) p > 0).Distinct().ToList()
            Dim nomes = If(doProfissional, NomesProfessoresProfissional(profs), EnsinoBasico.UtilService.HashNomesProfessores(profs))
            For Each r As DataRow In dt.Rows
                Dim dto As New DALDTOs.DTODiretorTurmaSecretario
                dto.idTurma = r.Try("Pk_Turma", 0)
                dto.diretorTurmaId = r.Try("Fk_ProfessorDirectorTurma", 0)
                dto.diretorTurmaNome = If(nomes.ContainsKey(dto.diretorTurmaId), nomes(dto.diretorTurmaId), "")
                dto.secretarioId = r.Try("Fk_ProfessorSecretario", 0)
                dto.secretarioNome = If(nomes.ContainsKey(dto.secretarioId), nomes(dto.secretarioId), "")
                res.Add(dto)
            Next
            Return res
        End Function

        ''' <summary>
        ''' The class director of the class: of the professional data for AppItem.Profissional, else of the regular
        ''' data; 0 when the class has none or is not found.
        ''' </summary>
        Public Shared Function GetIdDirectorTurma(aplicacao As MilaLia.Core.Shared.AppItem, idTurma As Integer) As Integer
            Dim dto = GetProfessoresDTSecretariosByIdsTurmas(aplicacao = MilaLia.Core.Shared.AppItem.Profissional, {idTurma}).FirstOrDefault()
            Return If(dto Is Nothing, 0, dto.diretorTurmaId)
        End Function

        Private Shared Function NomesProfessoresProfissional(pks As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            If pks.Count = 0 Then Return res
            Dim dt = BriteRix.DAL.DB.Select(BriteRix.DAL.Professor.Columns.Pk_Professor, BriteRix.DAL.Professor.Columns.Nome) _
                     .From(BriteRix.DAL.Professor.Schema).Where(BriteRix.DAL.Professor.Columns.Pk_Professor).In(pks).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                res(r.Try(BriteRix.DAL.Professor.Columns.Pk_Professor, 0)) = r.Try(BriteRix.DAL.Professor.Columns.Nome, "")
            Next
            Return res
        End Function

    End Class
End Namespace
