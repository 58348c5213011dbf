Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports MilaLia.Core.Shared

Namespace CriteriosV2
    ''' <summary>
    ''' The grade the evaluation criteria (version 2) propose for a student of a class's subject at a
    ''' moment: the average of the student's marks (on the 0-100 scale) in each domain, weighted by
    ''' the domains' weights of the subject's criteria setup (equal weights where the setup gives
    ''' none), shown on the class's scale: 0-20 for the secondary level, the levels 1-5 by the
    ''' official bands otherwise (ExamesService.NivelDaPercentagem).
    ''' </summary>
    Public Class PropostasService

        ''' <summary>The proposed grade, and as its draft the weighted 0-100 value it comes from ("" when no mark counts).</summary>
        Public Class Resultado
            Public Property Nota As String = ""
            Public Property Rascunho As String = ""
            Public Property NotaBase100 As Double?
        End Class

        Private ReadOnly _periodos As List(Of OrganizacaoPeriodo)
        Private ReadOnly _avaliacoes As List(Of CriteriosAvalV2Avaliacao)
        Private ReadOnly _criterios As Dictionary(Of Integer, CriteriosAvalV2)
        Private ReadOnly _pesos As Dictionary(Of Integer, Double)
        Private ReadOnly _zeroVinte As Boolean

        ''' <summary>
        ''' Takes the marks given (avaliacoes) of the subject in the class and the subject's criteria
        ''' of the class's curriculum, school year and organisation for the application.
        ''' </summary>
        Public Sub New(idTurma As Integer, idDisciplina As Integer, idModulo As Integer, idTipoDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer,
                       anoLetivo As Integer, idsOfertaTurno As IEnumerable(Of Integer), periodos As List(Of OrganizacaoPeriodo), idOrganizacao As Integer,
                       idAno As Integer, avaliacoes As List(Of CriteriosAvalV2Avaliacao), app As AppItem)
            _periodos = If(periodos, New List(Of OrganizacaoPeriodo))
            _avaliacoes = If(avaliacoes, New List(Of CriteriosAvalV2Avaliacao)).
                FindAll(Function(x) x.IdDisciplina = idDisciplina AndAlso x.IdGrupo = idGrupoOpcaoDisciplinar AndAlso x.IdTipo = idTipoDisciplina AndAlso x.IdModulo = idModulo)

            Dim idCurriculo = DaCurriculoDaTurma(idTurma)
            Dim idApp = CInt(app)
            _criterios = DataAcessFactorys.CriteriosV2Factory.GetCriterios(idCurriculo, anoLetivo, idOrganizacao, idApp).
                Where(Function(x) x.IDDisciplina = idDisciplina AndAlso x.IDGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar AndAlso
                                  x.IDTipoDisciplina = idTipoDisciplina AndAlso x.IDModulo = idModulo).
                GroupBy(Function(x) x.Id).ToDictionary(Function(g) g.Key, Function(g) g.First())

            Dim setup = DataAcessFactorys.CriteriosFactory.GetCriteriosByAno(idCurriculo, idAno, anoLetivo, idOrganizacao, idApp).
                FirstOrDefault(Function(x) x.IDDisciplina = idDisciplina AndAlso x.IDGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar AndAlso
                                           x.IDTipoDisciplina = idTipoDisciplina AndAlso x.IDModulo = idModulo)
            _pesos = New Dictionary(Of Integer, Double)
            If setup IsNot Nothing Then
                For Each d In setup.Dominios.Where(Function(x) x.Peso > 0)
                    _pesos(d.IDDominio) = d.Peso
                Next
            End If

            ' The levels graded 0-20 are the secondary ones (the curriculum's level 5).
            _zeroVinte = idCurriculo > 0 AndAlso New Curso(idCurriculo).Fk_NivelEnsino = 5
        End Sub

        Private Shared Function DaCurriculoDaTurma(idTurma As Integer) As Integer
            Dim dt = DB.Select(MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso").From(OfertaCurricular.Schema).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return 0
            Return dt.Rows(0).Try("Fk_Curso", 0)
        End Function

        ''' <summary>
        ''' The grade the criteria propose for the student at the moment: from the marks dated within
        ''' it or, acumulado, from the start of the first moment up to its end; with a year
        ''' (idAnoAluno above 0), the criteria of that year only where the subject has any.
        ''' </summary>
        Public Function CalculaNota(idAluno As Integer, idPeriodo As Integer, acumulado As Boolean, idAnoAluno As Integer) As Resultado
            Dim res As New Resultado
            Dim periodo = _periodos.FirstOrDefault(Function(x) x.Id = idPeriodo)
            If periodo Is Nothing Then Return res
            Dim inicio = If(acumulado AndAlso _periodos.Count > 0, _periodos.Min(Function(x) x.Inicio), periodo.Inicio).Date
            Dim fim = periodo.Fim.Date

            Dim criterios = _criterios
            If idAnoAluno > 0 AndAlso _criterios.Values.Any(Function(x) x.IDAno = idAnoAluno) Then
                criterios = _criterios.Where(Function(kv) kv.Value.IDAno = idAnoAluno).ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value)
            End If

            Dim marcas = _avaliacoes.Where(Function(x) x.IdAluno = idAluno AndAlso x.Data.Date >= inicio AndAlso x.Data.Date <= fim AndAlso
                                                    criterios.ContainsKey(x.IdCriteriosAvalV2) AndAlso Not String.IsNullOrWhiteSpace(x.Nota)).ToList
            If marcas.Count = 0 Then Return res

            Dim porDominio = marcas.GroupBy(Function(x) criterios(x.IdCriteriosAvalV2).IDDominio)
            Dim soma = 0.0, somaPesos = 0.0
            For Each g In porDominio
                Dim peso = If(_pesos.Count = 0, 1.0, If(_pesos.ContainsKey(g.Key), _pesos(g.Key), 0.0))
                If peso <= 0 Then Continue For
                soma += g.Average(Function(x) x.NotaBase100) * peso
                somaPesos += peso
            Next
            If somaPesos <= 0 Then Return res

            Dim base100 = Math.Round(soma / somaPesos, 2, MidpointRounding.AwayFromZero)
            res.NotaBase100 = base100
            res.Rascunho = base100.ToString(Globalization.CultureInfo.InvariantCulture)
            res.Nota = If(_zeroVinte, CInt(Math.Round(base100 / 5, MidpointRounding.AwayFromZero)).ToString(),
                          EnsinoBasico.ExamesService.NivelDaPercentagem(base100).ToString())
            Return res
        End Function

    End Class
End Namespace
