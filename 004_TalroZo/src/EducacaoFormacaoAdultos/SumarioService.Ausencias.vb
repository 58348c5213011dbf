Imports InovarDal
Imports InovarDal.EFAOrmModel
Imports InovarDal.DataAcessFactorys
Imports ServiceStack.OrmLite
Imports MilaLia.Core.Extensions.Collections

Namespace EducacaoFormacaoAdultos
    ''' <summary>
    ''' The EFA lessons' summaries of a subject and their students' absences (EFA_Sumario and
    ''' EFA_SumarioAusencia, where an absence is the time missed, "hh:mm").
    ''' </summary>
    Partial Public Class SumarioService

        ''' <summary>A student's absence in a summary: the student's number in the class and whether it is justified.</summary>
        Public Class AlunoAusenciaSumario
            Public Property IdAluno As Integer
            Public Property Numero As Integer
            Public Property Justificada As Boolean
            Public Property Ausencia As String
        End Class

        ''' <summary>A student of the class as the absence sheet of a summary lists them.</summary>
        Public Class AlunoSumario
            Public Property Pk_Ausencia As Integer
            Public Property Fk_aluno As Integer
            Public Property Processo As Integer
            Public Property Ordem As Integer
            Public Property Nome As String
            ''' <summary>The time missed ("hh:mm"); "" when none is recorded.</summary>
            Public Property Ausencia As String
            Public Property Justificada As Boolean
            ''' <summary>The enrolment's situation had not changed before the lesson.</summary>
            Public Property Matriculado As Boolean
            ''' <summary>The student had finished the course before the lesson.</summary>
            Public Property Terminou As Boolean
            ''' <summary>The student is certified in the summary's module.</summary>
            Public Property Certificado As Boolean
        End Class

        ''' <summary>
        ''' An absence as "hh:mm" (also "h" or "h:mm"), from none up to the lesson's length; the
        ''' result holds it written as "hh:mm" ("" stays "").
        ''' </summary>
        Public Shared Function ValidaHoraAusencia(ausencia As String, duracaoAula As TimeSpan) As ValidationResult(Of String)
            Dim texto As String = If(ausencia, "").Trim()
            If texto = "" Then Return ValidationResult(Of String).ValidResult("")
            If Not texto.Contains(":") Then texto &= ":00"
            Dim t As TimeSpan
            If Not TimeSpan.TryParse(texto, t) OrElse t < TimeSpan.Zero OrElse t.Days > 0 Then
                Return ValidationResult(Of String).NotValidResult("A ausência '" & ausencia & "' não é uma duração válida (hh:mm).", ausencia)
            End If
            If t > duracaoAula Then
                Return ValidationResult(Of String).NotValidResult("A ausência não pode exceder a duração da aula (" & duracaoAula.ToString("hh\:mm") & ").", ausencia)
            End If
            Return ValidationResult(Of String).ValidResult(t.ToString("hh\:mm"))
        End Function

        ''' <summary>
        ''' Stores the student's absence in the summary (in the summary's module); no time missed
        ''' ("" or "00:00") removes it.
        ''' </summary>
        Public Sub GuardaAusencia(idFalta As Integer, idSumario As Integer, idAluno As Integer, ausencia As String, user As String)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Dim existente As SumarioAusencia = If(idFalta > 0, db.GetByIdParam(Of SumarioAusencia)(idFalta),
                                                      db.SelectParam(Of SumarioAusencia)(Function(x) x.IdSumario = idSumario AndAlso x.IdAluno = idAluno).FirstOrDefault())
                Dim semAusencia As Boolean = String.IsNullOrWhiteSpace(ausencia) OrElse ausencia.Trim() = "00:00"
                If semAusencia Then
                    If existente IsNot Nothing AndAlso existente.Id > 0 Then db.DeleteByIdParam(Of SumarioAusencia)(existente.Id)
                    Return
                End If
                If existente Is Nothing OrElse existente.Id = 0 Then
                    Dim sumario = db.GetByIdParam(Of Sumario)(idSumario)
                    existente = New SumarioAusencia With {.IdSumario = idSumario, .IdAluno = idAluno, .IdModulo = If(sumario Is Nothing, 0, sumario.IdModulo), .CreatedBy = user, .CreatedOn = Now}
                End If
                existente.HorasAusencia = ausencia.Trim()
                existente.ModifiedBy = user
                existente.ModifiedOn = Now
                db.Save(existente)
            End Using
        End Sub

        ''' <summary>
        ''' The students of the class, by their number, with their absence in the summary (none for
        ''' a summary not saved), whether their enrolment still stood at the lesson, whether they had
        ''' finished the course and whether they are certified in the summary's module.
        ''' </summary>
        Public Function PreencheAlunos(idTurma As Integer, idSumario As Integer, inicio As Date) As List(Of AlunoSumario)
            Dim res As New List(Of AlunoSumario)
            Dim matriculas = EFAFactory.GetMatriculasTurma(idTurma)
            If Not matriculas.Any() Then Return res
            Dim idents = New GLOBAL_.AlunoService().GetIdentificacoesSimples(matriculas.Select(Function(m) m.IdAluno).Distinct()).ToDictionary(Function(x) x.IdAluno)

            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                Dim ausencias = If(idSumario > 0, db.SelectParam(Of SumarioAusencia)(Function(x) x.IdSumario = idSumario), New List(Of SumarioAusencia)) _
                                .GroupBy(Function(a) a.IdAluno).ToDictionary(Function(g) g.Key, Function(g) g.First())
                Dim sumario = If(idSumario > 0, db.GetByIdParam(Of Sumario)(idSumario), Nothing)
                Dim modulo As TurmaModulo = If(sumario IsNot Nothing AndAlso sumario.IdModulo > 0, db.GetByIdParam(Of TurmaModulo)(sumario.IdModulo), Nothing)

                For Each m In matriculas.OrderBy(Function(x) x.NumOrdem)
                    Dim ident As DALDTOs.DTOAlunoIdentSimples = Nothing
                    idents.TryGetValue(m.IdAluno, ident)
                    Dim a As SumarioAusencia = Nothing
                    ausencias.TryGetValue(m.IdAluno, a)
                    Dim certificado As Boolean = False
                    If modulo IsNot Nothing Then
                        Dim idMatricula As Integer = m.Id
                        certificado = db.SelectParam(Of MatriculaModulo)(Function(x) x.IdMatricula = idMatricula).Any(
                            Function(x) x.Cerificado AndAlso ((modulo.IdModuloEscolar > 0 AndAlso x.IdModuloEscolar = modulo.IdModuloEscolar) OrElse
                                                              (modulo.IdModuloUFCD > 0 AndAlso x.IdModuloUFCD = modulo.IdModuloUFCD) OrElse
                                                              (modulo.IdModuloProprio > 0 AndAlso x.IdModuloProprio = modulo.IdModuloProprio)))
                    End If
                    Dim dataSituacao As Date? = If(m.DataSituacao.HasValue AndAlso m.DataSituacao.Value.Year > 1900, m.DataSituacao, Nothing)
                    Dim dataFim As Date? = If(m.DataFinalizacaoCurso.HasValue AndAlso m.DataFinalizacaoCurso.Value.Year > 1900, m.DataFinalizacaoCurso, Nothing)
                    res.Add(New AlunoSumario With {
                        .Pk_Ausencia = If(a Is Nothing, 0, a.Id),
                        .Fk_aluno = m.IdAluno,
                        .Processo = If(ident Is Nothing, 0, ident.Processo),
                        .Ordem = m.NumOrdem,
                        .Nome = If(ident Is Nothing, "", ident.Nome),
                        .Ausencia = If(a Is Nothing, "", If(a.HorasAusencia, "")),
                        .Justificada = a IsNot Nothing AndAlso a.Justificada,
                        .Matriculado = Not dataSituacao.HasValue OrElse dataSituacao.Value.Date >= inicio.Date,
                        .Terminou = dataFim.HasValue AndAlso dataFim.Value.Date < inicio.Date,
                        .Certificado = certificado})
                Next
            End Using
            Return res
        End Function

        ''' <summary>
        ''' The absences of each summary, with the student's number in the summary's class.
        ''' </summary>
        Public Shared Function GetAlunosComAusenciasSumario(idsSumarios As List(Of Integer)) As Dictionary(Of Integer, List(Of AlunoAusenciaSumario))
            Dim res As New Dictionary(Of Integer, List(Of AlunoAusenciaSumario))
            If idsSumarios Is Nothing OrElse Not idsSumarios.Any() Then Return res
            Dim numeros As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))

            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                For Each id In idsSumarios.Distinct()
                    Dim idSumario As Integer = id
                    Dim ausencias = db.SelectParam(Of SumarioAusencia)(Function(x) x.IdSumario = idSumario)
                    If Not ausencias.Any() Then Continue For
                    Dim sumario = db.GetByIdParam(Of Sumario)(idSumario)
                    Dim idTurma As Integer = If(sumario Is Nothing, 0, sumario.IdTurma)
                    If Not numeros.ContainsKey(idTurma) Then
                        numeros(idTurma) = EFAFactory.GetMatriculasTurma(idTurma).GroupBy(Function(m) m.IdAluno).ToDictionary(Function(g) g.Key, Function(g) g.First().NumOrdem)
                    End If
                    res(idSumario) = ausencias.OrderBy(Function(a) numeros(idTurma).Try(a.IdAluno, 0)).Select(Function(a) New AlunoAusenciaSumario With {
                        .IdAluno = a.IdAluno, .Numero = numeros(idTurma).Try(a.IdAluno, 0), .Justificada = a.Justificada, .Ausencia = a.HorasAusencia}).ToList()
                Next
            End Using
            Return res
        End Function

        ''' <summary>
        ''' The class's summaries of the subject, by day and start, with their teacher's name.
        ''' </summary>
        Public Function PreencheSumariosDisciplina(idDisciplina As Integer, idTurma As Integer) As List(Of DALDTOs.DTOSumario)
            Dim sumarios As List(Of Sumario)
            Using db = EFADataConnection.DBFactory.OpenDbConnection()
                sumarios = db.SelectParam(Of Sumario)(Function(x) x.IdTurma = idTurma AndAlso x.IdDisciplina = idDisciplina)
            End Using
            Dim nomes = EnsinoBasico.UtilService.HashNomesProfessores(sumarios.Select(Function(s) s.IdProfessor).Distinct())
            Return sumarios.OrderBy(Function(s) s.Data).ThenBy(Function(s) s.Inicio) _
                           .Select(Function(s) New DALDTOs.DTOSumario(s.Id, 0, s.IdModulo, s.Data, s.Inicio, s.Fim, 0, s.Texto, nomes.Try(s.IdProfessor, ""), s.IdProfessor)).ToList()
        End Function

    End Class
End Namespace
