' Builds audit-log entries for grades recorded on a student's enrolment line, merging three
' sources into one list. The first source is log items read back as LinhaMatriculaNota snapshots.
' The second is period evaluations from LogAvaliacoesSecundario.GetLog, and the third is semester
' evaluations from GetLogSemestres. Each entry is a DTOLog whose nested DTO is filled piece by
' piece, and any query filter that fails drops the entry. GetDadosParaLog resolves the enrolment
' line through matricula, oferta turno, oferta curricular and matriz curricular for the first two
' sources, while the semester branch filters and groups its evaluations itself. DTOLog.FriendlyID
' then chooses between period grades and semester moments based on which DTO parts were set.
Imports InovarDal.DataAcessFactorys
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text

Namespace EnsinoBasico.Log
''' <summary>
''' Implements ILogType. LogType names the log type this class reads, and Filters names the query
''' fields the class honours.
''' </summary>
Friend Class NotaAlunoGravadaMatricula
    Implements ILogType
    Public ReadOnly Property LogType As API.Tipo
        Get
            Return API.Tipo.GravaRegistoNotasAlunoNaMatricula
        End Get
    End Property

    ''' <summary>
    ''' Each field listed here is tested both in GetDadosParaLog and in the semester branch of
    ''' GetLog.
    ''' </summary>
    Public ReadOnly Property Filters As API.Filtro()
        Get
            Return {
                    API.Filtro.NumeroProcesso,
                    API.Filtro.NomeAluno,
                    API.Filtro.Disciplina,
                    API.Filtro.AnoTurma,
                    API.Filtro.Turma
                }
        End Get
    End Property
    ''' <summary>
    ''' Fills AMatricula, ADisciplina, OAluno, ATurma and AAlinea on parcial in that order,
    ''' returning False at the first failed filter. A rejected parcial may be half filled, but the
    ''' callers skip it with Continue For and never add it. Each DAL object is built from a foreign
    ''' key read off the one before it.
    ''' </summary>
    Private Function GetDadosParaLog(query As API.Data, parcial As DTOLog, ByVal fkLinhaMatricula As Integer, ByVal fkAlinea1Periodo As Integer, ByVal fkAlinea2Periodo As Integer, ByVal fkAlinea3Periodo As Integer) As Boolean
        Dim linhaMatricula As New GalmelioDal.DALENSINOBASICO.LinhaMatricula(fkLinhaMatricula)
        Dim matricula = New DALENSINOBASICO.Matricula(linhaMatricula.Fk_Matricula)

        parcial.Data.AMatricula = New DTO.Matricula() With {
            .IdMatricula = linhaMatricula.Fk_Matricula
        }

        Dim fk_OfertaTurno = linhaMatricula.Fk_OfertaTurno
        Dim fk_Aluno = matricula.Fk_Aluno

        Dim OfertaTurno = New DALENSINOBASICO.OfertaTurno(fk_OfertaTurno)
        Dim ofertaCurricular = New DALENSINOBASICO.OfertaCurricular(OfertaTurno.Fk_OfertaCurricular)
        Dim matrizCurricular = New DALENSINOBASICO.MatrizCurricular(ofertaCurricular.Fk_MatrizCurricular)
        Dim disciplina = New DALENSINOBASICO.Disciplina(matrizCurricular.Fk_Disciplina)

        ' A text filter passes when the query field is empty. Otherwise both values must be
        ' non-empty and the NormComp2 form of the record must contain the NormComp2 form of the
        ' query. For example, a query Disciplina on a record whose NomeExtenso is empty fails, and
        ' the entry is skipped.
        Dim disciplinaFiltro As Boolean = (Not query.Disciplina.NullOrEmpty AndAlso Not disciplina.NomeExtenso.NullOrEmpty AndAlso disciplina.NomeExtenso.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse (query.Disciplina.NullOrEmpty)

        If Not disciplinaFiltro Then
            Return False
        End If

        parcial.Data.ADisciplina = New DTO.Disciplina() With {
            .IdDisciplina = matrizCurricular.Fk_Disciplina,
            .NomeDisciplina = disciplina.NomeExtenso
        }

        ' The student is loaded only after the discipline check passes, so entries already
        ' rejected skip this lookup.
        Dim Aluno = New DALIDENT.IdentAluno(fk_Aluno)

        ' AndAlso binds tighter than OrElse, so this reads (n > 0 and equal) or n = 0. With
        ' NumeroProcesso = -1 both halves are False, so every entry is rejected.
        Dim alunoFiltro As Boolean = (query.NumeroProcesso > 0 AndAlso Aluno.NumeroProcesso = query.NumeroProcesso OrElse query.NumeroProcesso = 0)
        Dim pessoallunoFiltro As Boolean = (Not query.NomeAluno.NullOrEmpty AndAlso Not Aluno.Nome.NullOrEmpty AndAlso Aluno.Nome.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse (query.NomeAluno.NullOrEmpty)
        If Not (alunoFiltro AndAlso pessoallunoFiltro) Then
            Return False
        End If
        parcial.Data.OAluno = New DTO.Aluno() With {
            .IdAluno = fk_Aluno,
            .NomeAluno = Aluno.Nome,
            .NumeroProcesso = Aluno.NumeroProcesso
        }

        ' The class is taken from the oferta curricular, not from the matricula.
        Dim fk_Trma As Integer = ofertaCurricular.Fk_Turma

        Dim turma = New DALENSINOBASICO.Turma(fk_Trma)

        Dim nomeAnoEscolarTurma = New DALIDENT.NomeAnoEscolar(turma.Fk_Ano)

        Dim filtroTurma As Boolean = (Not query.Turma.NullOrEmpty AndAlso Not turma.Designacao.NullOrEmpty AndAlso turma.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse (query.Turma.NullOrEmpty)
        ' The year filter matches against NomeAbreviadoParaTurma of the school year linked to the
        ' class. The same value later becomes DTO.Turma.Ano.
        Dim filtroAnoTurma As Boolean = (Not query.AnoTurma.NullOrEmpty AndAlso Not nomeAnoEscolarTurma.NomeAbreviadoParaTurma.NullOrEmpty AndAlso nomeAnoEscolarTurma.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse (query.AnoTurma.NullOrEmpty)

        If Not (filtroTurma AndAlso filtroAnoTurma) Then
            Return False
        End If
        parcial.Data.ATurma = New DTO.Turma() With {
            .IdTurma = fk_Trma,
            .DesignacaoTurma = turma.Designacao,
            .Ano = nomeAnoEscolarTurma.NomeAbreviadoParaTurma
        }

        ' One alínea record is loaded per period id. Its Valor is stored as the abbreviation and
        ' its Descricao as the full text.
        Dim _alinea1Periodo = New DALENSINOBASICO.TabelaAvaliacaoAlinea(fkAlinea1Periodo)
        Dim _alinea2Periodo = New DALENSINOBASICO.TabelaAvaliacaoAlinea(fkAlinea2Periodo)
        Dim _alinea3Periodo = New DALENSINOBASICO.TabelaAvaliacaoAlinea(fkAlinea3Periodo)

        parcial.Data.AAlinea = New DTO.Alinea() With {
            .IdAlinea1Periodo = fkAlinea1Periodo,
            .IdAlinea2Periodo = fkAlinea2Periodo,
            .IdAlinea3Periodo = fkAlinea3Periodo,
            .AlineaAbreviatura1Periodo = _alinea1Periodo.Valor,
            .AlineaAbreviatura2Periodo = _alinea2Periodo.Valor,
            .AlineaAbreviatura3Periodo = _alinea3Periodo.Valor,
            .Alinea1Periodo = _alinea1Periodo.Descricao,
            .Alinea2Periodo = _alinea2Periodo.Descricao,
            .Alinea3Periodo = _alinea3Periodo.Descricao
        }
        ' Clearing the semester list makes FriendlyID print the three period grades for these
        ' entries.
        parcial.Data.AsNotasEmSemestres = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Reads the three sources in turn into one list. Entries appear in source order, then in the
    ''' order each source returns them.
    ''' </summary>
    Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog

        Dim lst As New List(Of I)
        Dim logService = New LogService("", "")

        ' Loops over each tipo that API.ListarTipos returns for this LogType, then over each
        ' logged item deserialized as LinhaMatriculaNota.
        For Each logTipo In API.ListarTipos(Me.LogType)
            For Each log As LogService.LogItem In logService.GetLogAsSubSonicWithDetails(Of GalmelioDal.DALENSINOBASICO.LinhaMatriculaNota)(logTipo)
                Dim parcial As New DTOLog() With {
                .CreatedBy = log.CreatedBy,
                .CreatedOn = log.CreatedOn,
                .IP = log.IP
            }
                ' The snapshot saved with the log entry supplies the enrolment line and the three
                ' alínea ids passed to GetDadosParaLog.
                Dim minimalLog = TryCast(log.Obj, GalmelioDal.DALENSINOBASICO.LinhaMatriculaNota)

                If Not GetDadosParaLog(query, parcial, minimalLog.Fk_LinhaMatricula, minimalLog.Fk_Alinea1Periodo, minimalLog.Fk_Alinea2Periodo, minimalLog.Fk_Alinea3Periodo) Then
                    Continue For
                End If

                ' The stored positive flag is kept only when the grade or its description has
                ' non-blank text; otherwise the flag is False. For example, Nota1P = "" and
                ' Nota1PDescricao = " " give False whatever Nota1PPositiva holds.
                Dim nota1PositivaFlag As Boolean = If(ValidaPreenchimentoNotaPositiva(New List(Of String)(New String() {minimalLog.Nota1P, minimalLog.Nota1PDescricao})), minimalLog.Nota1PPositiva, False)
                Dim nota2PositivaFlag As Boolean = If(ValidaPreenchimentoNotaPositiva(New List(Of String)(New String() {minimalLog.Nota2P, minimalLog.Nota2PDescricao})), minimalLog.Nota2PPositiva, False)
                Dim nota3PositivaFlag As Boolean = If(ValidaPreenchimentoNotaPositiva(New List(Of String)(New String() {minimalLog.Nota3P, minimalLog.Nota3PDescricao})), minimalLog.Nota3PPositiva, False)

                parcial.Data.AsNotas = New DTO.Notas() With {
                        .Nota1P = minimalLog.Nota1P,
                        .Nota1PDescricao = minimalLog.Nota1PDescricao,
                        .Nota1PPositiva = nota1PositivaFlag,
                        .Nota2P = minimalLog.Nota2P,
                        .Nota2PDescricao = minimalLog.Nota2PDescricao,
                        .Nota2PPositiva = nota2PositivaFlag,
                        .Nota3P = minimalLog.Nota3P,
                        .Nota3PDescricao = minimalLog.Nota3PDescricao,
                        .Nota3PPositiva = nota3PositivaFlag
                    }

                lst.Add(parcial)
            Next
        Next

        'Buscar os dados da nova avaliação
        Dim logAvaliacaoList As List(Of LogAvaliacoesSecundario.LogAvaliacao) = LogAvaliacoesSecundario.GetLog()
        ' The second source holds period evaluations that carry an IdLM rather than a stored
        ' enrolment line snapshot.
        If logAvaliacaoList.Any Then

        For Each logAvaliacao In logAvaliacaoList
            For Each avaliacao In logAvaliacao.Avaliacoes
                Dim parcial As New DTOLog() With {
                    .CreatedBy = logAvaliacao.CreatedBy,
                    .CreatedOn = logAvaliacao.CreatedOn,
                    .IP = logAvaliacao.IP
                }

                ' Loads the grade row by IdLM only to read its Fk_LinhaMatricula for
                ' GetDadosParaLog.
                Dim linhaMatricula As New GalmelioDal.DALENSINOBASICO.LinhaMatriculaNota(avaliacao.IdLM)

                ' The alínea ids go through CInt to fit the Integer parameters of GetDadosParaLog.
                If Not GetDadosParaLog(query, parcial, linhaMatricula.Fk_LinhaMatricula, CInt(avaliacao.IdAlinea1P), CInt(avaliacao.IdAlinea2P), CInt(avaliacao.IdAlinea3P)) Then
                    Continue For
                End If

                ' Only the grade texts are set here. Descriptions stay Nothing and the nullable
                ' positive flags stay unset, so FriendlyID shows just the three grades.
                parcial.Data.AsNotas = New DTO.Notas() With {
                    .Nota1P = avaliacao.Nota1P,
                    .Nota2P = avaliacao.Nota2P,
                    .Nota3P = avaliacao.Nota3P
                }

                lst.Add(parcial)
            Next
        Next
        End If

        '----------logAvaliacaoSemestres
        Dim logAvaliacaoSemestresList As List(Of LogAvaliacoesSecundario.LogAvaliacaoSemestres) = LogAvaliacoesSecundario.GetLogSemestres()
        ' With no semester entries the method returns early, before the period lookup.
        If Not logAvaliacaoSemestresList.Any Then
            Return lst
        End If

        ' Gathers the IdMomento of every semester evaluation and fetches all their periods in one
        ' call, keyed by Id. An ILookup returns an empty sequence for a missing key, so a missing
        ' period gives Nothing on FirstOrDefault instead of throwing.
        Dim momentosPeriodo As ILookup(Of Integer, GalmelioDal.IdentOrmModel.OrganizacaoPeriodo) = DataAcessFactorys.OrganizacaoFactory.GetPeriodoByIds(logAvaliacaoSemestresList.SelectMany(Function(x) x.Avaliacoes.Select(Function(y) y.IdMomento)).ToList).ToLookup(Function(z) z.Id)
        For Each logAvaliacaoSemestres In logAvaliacaoSemestresList
            ' The student and matricula come from the first evaluation, and the whole entry is
            ' treated as that student's.
            Dim Notas1stAvaliacao = logAvaliacaoSemestres.Avaliacoes.FirstOrDefault()
            Dim pparcial_IdAluno As Integer = Notas1stAvaliacao.IdAluno
            Dim pparcial_IdMatricula As Integer = Notas1stAvaliacao.IdMatricula

            Dim alunoFk = New DALIDENT.IdentAluno(pparcial_IdAluno)
            ' The student filters are checked once per log entry, before any grouping. A failure
            ' skips all classes and disciplines in that entry.
            Dim alunoFiltro As Boolean = (query.NumeroProcesso > 0 AndAlso alunoFk.NumeroProcesso = query.NumeroProcesso OrElse query.NumeroProcesso = 0)
            Dim pessoallunoFiltro As Boolean = (Not query.NomeAluno.NullOrEmpty AndAlso Not alunoFk.Nome.NullOrEmpty AndAlso alunoFk.Nome.NormComp2.Contains(query.NomeAluno.NormComp2)) OrElse (query.NomeAluno.NullOrEmpty)
            If Not (alunoFiltro AndAlso pessoallunoFiltro) Then
                Continue For
            End If

            ' Groups by IdTurma and then by IdDisciplina, giving one DTOLog per pair. For example,
            ' class A with two disciplines plus class B with one gives three entries.
            For Each avaliacoesFromTurma In logAvaliacaoSemestres.Avaliacoes.GroupBy(Function(x) x.IdTurma)
                Dim turmaFk = New DALENSINOBASICO.Turma(avaliacoesFromTurma.Key)
                Dim anoEscolar = New DALIDENT.NomeAnoEscolar(turmaFk.Fk_Ano)
                ' This is the same Turma and AnoTurma test as in GetDadosParaLog, inverted so that
                ' either failure skips the class group.
                If Not ((Not query.Turma.NullOrEmpty AndAlso Not turmaFk.Designacao.NullOrEmpty AndAlso turmaFk.Designacao.NormComp2.Contains(query.Turma.NormComp2)) OrElse (query.Turma.NullOrEmpty)) OrElse Not ((Not query.AnoTurma.NullOrEmpty AndAlso Not anoEscolar.NomeAbreviadoParaTurma.NullOrEmpty AndAlso anoEscolar.NomeAbreviadoParaTurma.NormComp2.Contains(query.AnoTurma.NormComp2)) OrElse (query.AnoTurma.NullOrEmpty)) Then
                    Continue For
                End If
                For Each avaliacoesFromDisciplinas In avaliacoesFromTurma.GroupBy(Function(x) x.IdDisciplina)
                    If avaliacoesFromDisciplinas Is Nothing Then
                        Continue For
                    End If
                    Dim parcial As New DTOLog() With {
                        .CreatedBy = logAvaliacaoSemestres.CreatedBy,
                        .CreatedOn = logAvaliacaoSemestres.CreatedOn,
                        .IP = logAvaliacaoSemestres.IP
                    }

                    ' Student, matricula and class parts are filled before the discipline filter.
                    ' A rejected parcial is still never added.
                    parcial.Data.AMatricula = New DTO.Matricula() With {.IdMatricula = pparcial_IdMatricula}
                    parcial.Data.OAluno = New DTO.Aluno() With {.IdAluno = pparcial_IdAluno, .NomeAluno = alunoFk.Nome, .NumeroProcesso = alunoFk.NumeroProcesso}
                    parcial.Data.ATurma = New DTO.Turma() With {.IdTurma = avaliacoesFromTurma.Key, .DesignacaoTurma = turmaFk.Designacao, .Ano = anoEscolar.NomeAbreviadoParaTurma}
                    'Disciplina
                    Dim pparcial_IdDisciplina As Integer = avaliacoesFromDisciplinas.Key
                    Dim _disciplina = New DALENSINOBASICO.Disciplina(pparcial_IdDisciplina)

                    Dim disciplinaFiltro As Boolean = (Not query.Disciplina.NullOrEmpty AndAlso Not _disciplina.NomeExtenso.NullOrEmpty AndAlso _disciplina.NomeExtenso.NormComp2.Contains(query.Disciplina.NormComp2)) OrElse (query.Disciplina.NullOrEmpty)
                    If Not disciplinaFiltro Then
                        Continue For
                    End If

                    parcial.Data.ADisciplina = New DTO.Disciplina() With {.IdDisciplina = pparcial_IdDisciplina, .NomeDisciplina = _disciplina.NomeExtenso}
                    ' Setting EscolaUsaSemestres to True and AsNotas to Nothing makes FriendlyID
                    ' list moments instead of period grades.
                    parcial.Data.AsNotasEmSemestres = New List(Of DTO.NotasEmSemestres)
                    parcial.EscolaUsaSemestres = True

                    parcial.Data.AsNotas = Nothing
                    parcial.Data.AAlinea = Nothing
                    For Each a As LogAvaliacoesSecundario.AvaliacaoSemestres In avaliacoesFromDisciplinas
                        ' An unknown IdMomento gives Nothing here, and the moment name then falls
                        ' back to an empty string.
                        Dim periodo = momentosPeriodo(a.IdMomento).FirstOrDefault()
                        ' NotaDescricao is stored in Nota and NotaFantasia in NotaDescricao; the
                        ' names differ between source and DTO.
                        parcial.Data.AsNotasEmSemestres.Add(New DTO.NotasEmSemestres() With {
                            .Momento = If(periodo IsNot Nothing, periodo.DesignacaoCurta, ""),
                            .Nota = a.NotaDescricao,
                            .NotaDescricao = a.NotaFantasia,
                            .NotaPositiva = a.NotaPositiva,
                            .NotaValor = a.NotaValor
                        })
                    Next

                    lst.Add(parcial)
                Next
            Next
        Next

        Return lst

    End Function

    ''' <summary>
    ''' Returns True when at least one string in the list has non-whitespace text. A Nothing list,
    ''' an empty list, or a list that is all blank returns False.
    ''' </summary>
    Private Function ValidaPreenchimentoNotaPositiva(notas As List(Of String)) As Boolean

        If notas IsNot Nothing Then
            Return notas.Any(Function(x) Not String.IsNullOrWhiteSpace(x))
        End If

        Return False
    End Function

    ''' <summary>
    ''' Every section starts as a new instance, so a fresh DTO never has a Nothing part. GetLog sets
    ''' AsNotas, AAlinea or AsNotasEmSemestres to Nothing on purpose to steer FriendlyID.
    ''' </summary>
    Friend Class DTO
        Property OAluno As Aluno = New Aluno()
        Public Property ATurma As Turma = New Turma()
        Public Property AMatricula As Matricula = New Matricula()
        Public Property ADisciplina As Disciplina = New Disciplina()
        Public Property AAlinea As Alinea = New Alinea()
        Public Property AsNotas As Notas = New Notas()
        Public Property AsNotasEmSemestres As List(Of NotasEmSemestres) = New List(Of NotasEmSemestres)


        Class Aluno
            Public Property IdAluno As Integer
            Public Property NomeAluno As String
            Public Property NumeroProcesso As Integer

        End Class
        Class Turma
            Public Property IdTurma As Integer
            Public Property Ano As String
            Public Property DesignacaoTurma As String
        End Class
        Class Matricula
            Public Property IdMatricula As Integer
        End Class

        Class Alinea
            Public Property IdAlinea1Periodo As Integer
            Public Property IdAlinea2Periodo As Integer
            Public Property IdAlinea3Periodo As Integer

            Public Property AlineaAbreviatura1Periodo As String
            Public Property AlineaAbreviatura2Periodo As String
            Public Property AlineaAbreviatura3Periodo As String

            Public Property Alinea1Periodo As String
            Public Property Alinea2Periodo As String
            Public Property Alinea3Periodo As String
        End Class

        ''' <summary>
        ''' The positive flags are nullable; entries from the second source leave them Nothing.
        ''' </summary>
        Class Notas
            Inherits BaseDTO
            Public Property Nota1P As String
            Public Property Nota1PDescricao As String
            Public Property Nota1PPositiva As Boolean?

            Public Property Nota2P As String
            Public Property Nota2PDescricao As String
            Public Property Nota2PPositiva As Boolean?

            Public Property Nota3P As String
            Public Property Nota3PDescricao As String
            Public Property Nota3PPositiva As Boolean?
        End Class

        Class NotasEmSemestres
            Inherits BaseDTO
            Public Property Momento As String
            Public Property Nota As String
            Public Property NotaDescricao As String
            Public Property NotaPositiva As Boolean?
            Public Property NotaValor As String
        End Class

        Class Disciplina
            Public Property IdDisciplina As Integer
            Public Property NomeDisciplina As String
        End Class

    End Class

    ''' <summary>
    ''' Data is created with the object and is read-only. GetLog fills its sections, and FriendlyID
    ''' and PrettyPrint read them.
    ''' </summary>
    Class DTOLog
        Implements I
        ''' <summary>
        ''' The backing field is read directly by FriendlyID to choose the grade format.
        ''' </summary>
        Private _usaSemestres As Boolean
        Public Property EscolaUsaSemestres As Boolean
            Get
                Return _usaSemestres
            End Get
            Set(value As Boolean)
                _usaSemestres = value
            End Set
        End Property
        Friend ReadOnly Property Data As New DTO
        Public Property CreatedBy As String Implements I.CreatedBy
        Public Property CreatedOn As Date Implements I.CreatedOn

        ''' <summary>
        ''' The text always starts with student, process number, year and class, and discipline.
        ''' Then either the three period grades or each semester moment is appended, depending on
        ''' which DTO parts are set.
        ''' </summary>
        Function FriendlyID() As String Implements I.FriendlyID
            Dim resultado As String
            Dim auxLista As New List(Of String)

            resultado = String.Join(", ", {
                                "Aluno: " + Data.OAluno.NomeAluno,
                                "Nº processo: " & Data.OAluno.NumeroProcesso,
                                "Ano - Turma: " + Data.ATurma.Ano + " - " + Data.ATurma.DesignacaoTurma,
                                "Disciplina: " + Data.ADisciplina.NomeDisciplina
                                })
            ' When both grade parts are Nothing, only the base identification is returned.
            If Data.AsNotasEmSemestres Is Nothing AndAlso Data.AsNotas Is Nothing Then
                Return resultado
            End If

            ' Period grades are used when AsNotas is set and the semester flag is False. For
            ' example, Nota1P "3", Nota2P "4" and Nota3P "" append "1ª P:3, 2ª P:4, 3ª P:".
            If Data.AsNotas IsNot Nothing AndAlso Not _usaSemestres Then
                Return String.Join(", ", {
                    resultado,
                    String.Format("1ª P:{0}, 2ª P:{1}, 3ª P:{2}", Data.AsNotas.Nota1P, Data.AsNotas.Nota2P, Data.AsNotas.Nota3P)
                })
            Else
                ' This branch is also reached when AsNotas is set but the semester flag is True.
                ' The moments are printed only if the list exists; otherwise the base text falls
                ' through.
                If Data.AsNotasEmSemestres IsNot Nothing Then
                    auxLista = New List(Of String)
                    For Each notas As DTO.NotasEmSemestres In Data.AsNotasEmSemestres
                        ' A null NotaPositiva gives Nothing from ?.ToString, so the text reads
                        ' "Positiva: ". True gives "Positiva: True".
                        auxLista.Add(String.Join(", ", "Momento: " + notas.Momento, "Nota: " + notas.Nota, "Positiva: " + notas.NotaPositiva?.ToString()))
                    Next
                    Return String.Join(", ",
                    {resultado,
                     String.Join(", ", auxLista)}
                    )
                End If

            End If
            Return resultado
        End Function

        Function PrettyPrint() As String Implements I.PrettyPrint
            ' Dumps the whole DTO with ServiceStack's TypeSerializer, including the sections left
            ' as Nothing.
            Return TypeSerializer.Dump(Me.Data)
        End Function
        Property IP As String Implements I.IP

    End Class

End Class
End Namespace
