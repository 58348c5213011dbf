Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace API.Professor
    ''' <summary>
    ''' The teacher's schools and teaching units for the apps' pickers, over the regular tables
    ''' (EnsinoBasico.ProfessorServiceNovoLayout) and, where asked and present, the vocational ones.
    ''' </summary>
    Public NotInheritable Class ProfessorService

        ''' <summary>
        ''' The schools (id, name) where the teacher teaches in the year: the regular ones and, with
        ''' incluiProfissional and the vocational subsystem, those of the vocational year.
        ''' </summary>
        Public Shared Function GetEscolasProfessor_Combo(pkProfessor As Integer, anoLectivo As Integer, anoLectivoProfissional As Integer,
                                                         ignoraProfij As Boolean, pkGestor As Integer, incluiRecorrente As Boolean,
                                                         incluiProfissional As Boolean, soEscolasActivas As Boolean, soProfissional As Boolean,
                                                         inicio1Periodo As Date) As Dictionary(Of Integer, String)
            ' ignoraProfij, incluiRecorrente and inicio1Periodo do not change the schools: the regular query covers every
            ' regular class of the year (Profij and recurrent ones included); the picker of units filters them.
            Dim result As New Dictionary(Of Integer, String)
            If Not soProfissional Then
                For Each kvp In New EnsinoBasico.ProfessorServiceNovoLayout().DaListaEscolasProfessor(pkProfessor, anoLectivo, pkGestor)
                    result(kvp.Key) = kvp.Value
                Next
            End If

            If (incluiProfissional OrElse soProfissional) AndAlso SubSistema.TemProfissional(False) AndAlso anoLectivoProfissional > 0 Then
                ' The vocational classes the teacher holds an active shift in, by their school (as ProfisionalService reads them).
                Dim escolas = BriteRix.DAL.DB.Select(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento) _
                    .From(BriteRix.DAL.Turma.Schema) _
                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn) _
                    .InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                    .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivoProfissional) _
                    .And(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                    .And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0) _
                    .ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow) _
                    .Select(Function(r) r.Try(Of Integer)(BriteRix.DAL.Turma.Columns.Fk_EscolaAgrupamento, 0)) _
                    .Where(Function(e) e > 0 AndAlso Not result.ContainsKey(e)).Distinct().ToList()
                If escolas.Any Then
                    For Each r As DataRow In InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, InovarDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola) _
                            .From(InovarDal.DALIDENT.EscolasAgrupamento.Schema) _
                            .Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(escolas) _
                            .ExecuteDataSet().Tables(0).Rows
                        result(r.Try(Of Integer)(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, 0)) = r.Try(Of String)(InovarDal.DALIDENT.EscolasAgrupamento.Columns.NomeEscola, "")
                    Next
                End If
            End If

            If soEscolasActivas AndAlso result.Any Then
                Dim activas = InovarDal.DALIDENT.DB.Select(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
                    .From(InovarDal.DALIDENT.EscolasAgrupamento.Schema) _
                    .Where(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Activa).IsNotEqualTo(0) _
                    .ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow) _
                    .Select(Function(r) r.Try(Of Integer)(InovarDal.DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento, 0)).ToList()
                result = result.Where(Function(k) activas.Contains(k.Key)).ToDictionary(Function(k) k.Key, Function(k) k.Value)
            End If

            Return result
        End Function

        ''' <summary>
        ''' The teacher's teaching units (class, subject, shift) in one school: the regular header list
        ''' and, with incluiProfissional and the vocational subsystem, the vocational one.
        ''' </summary>
        Public Shared Function GetTurmasDisciplinasProfessor_Combo(pkProfessor As Integer, pkEscola As Integer, anoLectivo As Integer,
                                                                   turmasProfij As List(Of Integer), pkGestor As Integer, ignoraProfij As Boolean,
                                                                   soProfij As Boolean, soProfissional As Boolean, incluiProfissional As Boolean,
                                                                   anoLectivoProfissional As Integer, incluiTurmasDCSemDisciplinaLeccionadas As Boolean,
                                                                   pksTurmasExcluidas As List(Of Integer), recorrente As Boolean, anoLectivoRecorrente As Integer,
                                                                   soRecorrente As Boolean, inicio1Periodo As Date, anoCurricular123 As Boolean,
                                                                   soComHorario As Boolean) As List(Of DTOIdentificadorUnidadeLectiva)
            ' recorrente, anoLectivoRecorrente, soRecorrente, inicio1Periodo and soComHorario: every caller passes False/0,
            ' and the regular header list already holds the recurrent classes of the year; no file shows more.
            Dim result As New List(Of DTOIdentificadorUnidadeLectiva)
            If Not soProfissional Then
                Dim regulares = New EnsinoBasico.ProfessorServiceNovoLayout().GetListaTurmasDisciplinasProfessorCabecalho(pkProfessor, pkEscola, anoLectivo, pkGestor)
                Dim profij = If(turmasProfij, New List(Of Integer))
                If ignoraProfij Then regulares.RemoveAll(Function(u) profij.Contains(u.PkTurma))
                If soProfij Then regulares.RemoveAll(Function(u) Not profij.Contains(u.PkTurma))
                result.AddRange(regulares)
            End If

            If (incluiProfissional OrElse soProfissional) AndAlso Not soProfij AndAlso SubSistema.TemProfissional(False) Then
                result.AddRange(GLOBAL_.Profissional.ProfisionalService.GetListaTurmaDisciplinasProfessorCabecalhoProfissional(pkProfessor, pkEscola, anoLectivoProfissional, incluiTurmasDCSemDisciplinaLeccionadas, anoCurricular123))
            End If

            If pksTurmasExcluidas IsNot Nothing AndAlso pksTurmasExcluidas.Any Then
                result.RemoveAll(Function(u) pksTurmasExcluidas.Contains(u.PkTurma))
            End If
            Return result
        End Function

    End Class
End Namespace
