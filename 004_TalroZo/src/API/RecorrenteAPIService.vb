Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.API.Models
Imports RDAL = InovarRecorrenteDAL.DAL

''' <summary>
''' The recurrent-education (Recorrente) track as the app services see it, on the recurrent data
''' layer (InovarRecorrenteDAL): the same reads TurmaRegularService makes of the regular and
''' vocational tracks. Only the members the callers use.
''' </summary>
Public Class RecorrenteAPIService

    ''' <summary>
    ''' The recurrent classes of the school year the teacher directs or teaches in (an active
    ''' shift), one per class, named "year - class" ("Rec- " before it with prefixoNomeTurma, as
    ''' the vocational classes take "Prof- "), with their director's name and e-mail.
    ''' </summary>
    Public Function DaListaTurmasDoProfessorActivoOuDT(idProfessor As Integer, anoLectivo As Integer, prefixoNomeTurma As Boolean) As List(Of TurmaSimples)
        Dim qx = RDAL.DB.Select("DISTINCT " & RDAL.Turma.Pk_TurmaColumn.QualifiedName & " Id",
                                RDAL.Turma.DesignacaoColumn.QualifiedName & " Turma",
                                RDAL.Turma.Fk_AnoColumn.QualifiedName & " IdAno",
                                RDAL.Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " IdDiretorTurma").
            From(RDAL.Turma.Schema).
            LeftOuterJoin(RDAL.OfertaCurricular.Fk_TurmaColumn, RDAL.Turma.Pk_TurmaColumn).
            LeftOuterJoin(RDAL.OfertaTurno.Fk_OfertaCurricularColumn, RDAL.OfertaCurricular.Pk_OfertaCurricularColumn).
            LeftOuterJoin(RDAL.ProfessorTurno.Fk_OfertaTurnoColumn, RDAL.OfertaTurno.Pk_OfertaTurnoColumn).BuildSqlStatement() &
            " WHERE " & RDAL.Turma.AnoLectivoColumn.QualifiedName & " = @anoLectivo" &
            " AND (" & RDAL.Turma.Fk_ProfessorDirectorTurmaColumn.QualifiedName & " = @pkProfessor" &
            " OR (" & RDAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " = @pkProfessor AND " & RDAL.ProfessorTurno.ActivoColumn.QualifiedName & " = 1))"
        Dim turmas = MilaLia.Core.SQL.Q(BdItem.Recorrente, qx, MilaLia.Core.SQL.Parameter("anoLectivo", anoLectivo), MilaLia.Core.SQL.Parameter("pkProfessor", idProfessor)).
            ToTypedList(Of TurmaSimples)().GroupBy(Function(x) x.Id).Select(Function(g) g.First()).ToList()
        Completa(turmas)
        For Each t In turmas
            t.IsDT = t.IdDiretorTurma <> 0 AndAlso t.IdDiretorTurma = idProfessor
            t.AnoLetivo = anoLectivo
            If prefixoNomeTurma Then t.Nome = "Rec- " & t.Nome
        Next
        Return turmas
    End Function

    ''' <summary>The recurrent classes with these keys, named "year - class", by key.</summary>
    Public Shared Function GetNomesTurmas(pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
        Dim ids = pksTurma.Distinct().ToList()
        If ids.Count = 0 Then Return New Dictionary(Of Integer, TurmaSimples)
        Dim turmas = RDAL.DB.Select(RDAL.Turma.Columns.Pk_Turma & " Id", RDAL.Turma.Columns.Fk_Ano & " IdAno", RDAL.Turma.Columns.Designacao & " Turma",
                                    RDAL.Turma.Columns.Fk_ProfessorDirectorTurma & " IdDiretorTurma", RDAL.Turma.Columns.AnoLectivo & " AnoLetivo").
            From(RDAL.Turma.Schema).Where(RDAL.Turma.Columns.Pk_Turma).In(ids).ExecuteTypedList(Of TurmaSimples)()
        Completa(turmas)
        Return turmas.GroupBy(Function(x) x.Id).ToDictionary(Function(g) g.Key, Function(g) g.First())
    End Function

    ''' <summary>The year's name (the recurrent years' designation), the display name and the director's name and e-mail.</summary>
    Private Shared Function Completa(turmas As List(Of TurmaSimples)) As List(Of TurmaSimples)
        Dim anos As New Dictionary(Of Integer, String)
        For Each r As DataRow In RDAL.DB.Select(RDAL.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, RDAL.NomeAnoEscolar.Columns.Designacao).From(RDAL.NomeAnoEscolar.Schema).ExecuteDataSet().Tables(0).Rows
            Dim id = r.Try(RDAL.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, 0)
            If Not anos.ContainsKey(id) Then anos(id) = r.Try(RDAL.NomeAnoEscolar.Columns.Designacao, "")
        Next
        Dim idsDT = turmas.Select(Function(x) x.IdDiretorTurma).Where(Function(x) x <> 0).Distinct().ToList()
        Dim diretores As New Dictionary(Of Integer, InovarDal.DALIDENT.Professor)
        If idsDT.Count > 0 Then
            diretores = New InovarDal.DALIDENT.ProfessorCollection().Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, idsDT).Load().
                ToDictionary(Function(x) x.Pk_Professor)
        End If
        For Each t In turmas
            t.NomeAno = If(anos.ContainsKey(t.IdAno), anos(t.IdAno), "")
            t.Nome = t.NomeAno & " - " & t.Turma
            t.Aplicacao = AppItem.Recorrente
            Dim dt As InovarDal.DALIDENT.Professor = Nothing
            If diretores.TryGetValue(t.IdDiretorTurma, dt) Then
                t.NomeDT = dt.Nome
                t.EmailDT = dt.Email
            End If
        Next
        Return turmas
    End Function

End Class
