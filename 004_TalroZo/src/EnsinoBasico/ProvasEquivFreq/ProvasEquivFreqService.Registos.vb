Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs.ProvasEquivFreq

Namespace EnsinoBasico.ProvasEquivFreq

    Partial Public Class ProvasEquivFreqService

        ' The registrations (M_InscricaoProvasEquivFreq, not deleted) with their records per subject and phase
        ' (M_RegistoProvasEquivFreq: FK_Disciplina, CodigoDisciplina, Fase, Inscrito, Faltou and the marks PE, PO,
        ' PP, CF, as DTORegistoProvaDisciplinaAluno holds them).
        Private Shared Function Registos(idsAlunos As IEnumerable(Of Integer), fkNivelEnsino As Integer, anoLectivo As Integer, fkEscola As Integer,
                                         fkDisciplina As Integer) As DataTable
            ' The level and year filters are always applied. Each optional filter below adds its
            ' SQL fragment and its parameter together, so the text and the parameter list stay in
            ' step.
            Dim params As New List(Of SqlParameter) From {SQL.Parameter("@nivel", fkNivelEnsino), SQL.Parameter("@ano", anoLectivo)}
            ' The join gives one row for each record (a subject in a phase) of each live
            ' registration, with the registration's columns repeated on every row.
            Dim sqlText = "SELECT i.PK_InscricaoProvasEquivFreq, i.FK_Aluno, i.FK_Escola, i.FK_Turma, i.FK_NivelEnsino, i.AnoLectivo, r.* " &
                          "FROM M_InscricaoProvasEquivFreq i INNER JOIN M_RegistoProvasEquivFreq r ON r.FK_InscricaoProvasEquivFreq = i.PK_InscricaoProvasEquivFreq " &
                          "WHERE i.Apagada = 0 AND i.FK_NivelEnsino = @nivel AND i.AnoLectivo = @ano"
            ' A school or subject key of 0 or less means no filter on that column.
            If fkEscola > 0 Then sqlText &= " AND i.FK_Escola = @escola" : params.Add(SQL.Parameter("@escola", fkEscola))
            If fkDisciplina > 0 Then sqlText &= " AND r.FK_Disciplina = @disciplina" : params.Add(SQL.Parameter("@disciplina", fkDisciplina))
            ' Nothing means all students. An empty list returns an empty table without querying,
            ' since "IN ()" is not valid SQL.
            If idsAlunos IsNot Nothing Then
                Dim ids = idsAlunos.Distinct().ToList()
                If ids.Count = 0 Then Return New DataTable
                ' Each id gets its own parameter, named by its index. For example, ids {7, 9} give
                ' "IN (@a0, @a1)" with @a0 = 7 and @a1 = 9. Both Selects walk the same list in the
                ' same order, so the names match.
                sqlText &= " AND i.FK_Aluno IN (" & String.Join(", ", ids.Select(Function(id, n) "@a" & n)) & ")"
                params.AddRange(ids.Select(Function(id, n) SQL.Parameter("@a" & n, id)))
            End If
            Return SQL.Q(BdItem.EnsinoBasico, sqlText, params.ToArray())
        End Function

        ''' <summary>
        ''' Each student's records per subject (with the marks of each phase), every student given having an entry
        ''' (empty when not registered).
        ''' </summary>
        Public Shared Function DaListaRegistosDeProvasPorAluno(idsAlunos As List(Of Integer), fkNivelEnsino As Integer, anoLectivo As Integer, fkEscola As Integer) As Dictionary(Of Integer, List(Of DTORegistoProvaDisciplinaAluno))
            ' Every distinct requested student gets an empty list first, so each one has an entry
            ' even without rows. Nothing becomes an empty list, which makes Registos return an
            ' empty table at once.
            Dim res = If(idsAlunos, New List(Of Integer)).Distinct().ToDictionary(Function(id) id, Function(id) New List(Of DTORegistoProvaDisciplinaAluno))
            ' A subject of 0 means every subject of the students' registrations.
            Dim dt = Registos(res.Keys, fkNivelEnsino, anoLectivo, fkEscola, 0)
            ' This caches subject names, so each subject's record is loaded once per call.
            Dim nomes As New Dictionary(Of Integer, String)
            For Each r As DataRow In dt.Rows
                Dim idAluno = r.Try("FK_Aluno", 0)
                Dim idDisciplina = r.Try("FK_Disciplina", 0)
                Dim codigo = r.Try("CodigoDisciplina", 0)
                ' Rows are grouped by subject id and code. The first row of a pair creates the
                ' DTO, and later rows (the other phases) add their marks to it. The student key is
                ' always present, because the query only returned the requested students.
                Dim reg = res(idAluno).FirstOrDefault(Function(x) x.FK_Disciplina = idDisciplina AndAlso x.CodigoDisciplina = codigo)
                If reg Is Nothing Then
                    ' A subject id of 0 or less gets an empty name without loading a record.
                    If Not nomes.ContainsKey(idDisciplina) Then nomes(idDisciplina) = If(idDisciplina > 0, New InovarDal.DALENSINOBASICO.Disciplina(idDisciplina).NomeExtenso, "")
                    reg = New DTORegistoProvaDisciplinaAluno(r.Try("PK_InscricaoProvasEquivFreq", 0), idDisciplina, r.Try("FK_NivelEnsino", 0), idAluno,
                                                             r.Try("FK_Escola", 0), r.Try("AnoLectivo", 0), codigo, nomes(idDisciplina), False)
                    ' The class flag comes from the first row of the pair and is true when the
                    ' registration has a class.
                    reg.TurmaAberta = r.Try("FK_Turma", 0) > 0
                    res(idAluno).Add(reg)
                End If
                Dim fase = r.Try("Fase", 0)
                Dim c As New DTORegistoProvaDisciplinaAlunoClassificacaoFase(r.Try("PK_RegistoProvasEquivFreq", 0), fase, r.Try("PE", ""), r.Try("PO", ""),
                                                                             r.Try("PP", ""), r.Try("CF", ""), r.Try("Inscrito", False), r.Try("Faltou", False))
                ' The phase's marks are stored under its phase number, and a later row with the
                ' same phase replaces them.
                reg.Classificacoes(fase) = c
                ' A subject counts as assessed once a phase has its final mark.
                If Not String.IsNullOrWhiteSpace(c.CF) Then reg.JaAvaliado = True
            Next
            Return res
        End Function

        ''' <summary>The students registered in the phase for the subject (its id and code), by name.</summary>
        Public Shared Function DaListaAlunosInscritosPorDisciplina(fkNivelEnsino As Integer, anoLectivo As Integer, fkDisciplina As Integer,
                                                                   codigoDisciplina As Integer, fase As Integer) As IEnumerable(Of DTOAlunoInscrito)
            ' This reads every school's registrations for the subject. The phase, the registered
            ' flag and the code are filtered in memory below.
            Dim dt = Registos(Nothing, fkNivelEnsino, anoLectivo, 0, fkDisciplina)
            ' A code of 0 or less accepts any code of the subject.
            Dim linhas = dt.Rows.Cast(Of DataRow)().Where(Function(r) r.Try("Fase", 0) = fase AndAlso r.Try("Inscrito", False) AndAlso
                                                              (codigoDisciplina <= 0 OrElse r.Try("CodigoDisciplina", 0) = codigoDisciplina)).ToList()
            Dim res As New List(Of DTOAlunoInscrito)
            ' A student with several matching rows, for example under two codes, is listed once.
            For Each idAluno In linhas.Select(Function(r) r.Try("FK_Aluno", 0)).Distinct()
                Dim aluno As New InovarDal.DALIDENT.IdentAluno(idAluno)
                ' The class shown is the one on the student's first matching row.
                Dim linha = linhas.First(Function(r) r.Try("FK_Aluno", 0) = idAluno)
                res.Add(New DTOAlunoInscrito With {.FK_Aluno = idAluno, .NumeroProcesso = aluno.NumeroProcesso, .Nome = aluno.Nome, .FK_Turma = linha.Try("FK_Turma", 0)})
            Next
            Return res.OrderBy(Function(x) x.Nome)
        End Function

        ''' <summary>
        ''' The ids of the TIC subjects (Tecnologias de Informação e Comunicação), read from the subjects table by their
        ''' abbreviation or name.
        ''' </summary>
        Public Shared Function GetIdsDisciplinaTIC() As List(Of Integer)
            ' "TIC" must match the abbreviation or short name exactly. The full name is matched
            ' with LIKE, where each % stands for any run of characters. Distinct drops ids found
            ' by more than one condition.
            Return SQL.Q(BdItem.EnsinoBasico, "SELECT PK_Disciplina FROM C_Disciplina WHERE Sigla = @sigla OR NomeReduzido = @sigla OR NomeExtenso LIKE @nome",
                         SQL.Parameter("@sigla", "TIC"), SQL.Parameter("@nome", "Tecnologias de Informa%o e Comunica%o")) _
                      .Rows.Cast(Of DataRow)().Select(Function(r) r.Try("PK_Disciplina", 0)).Distinct().ToList()
        End Function

    End Class

End Namespace
