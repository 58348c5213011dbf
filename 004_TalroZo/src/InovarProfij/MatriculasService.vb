Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports SituacaoDaLinhaMatricula = TalroZo.EnsinoBasico.MatriculasNovoLayoutService.SituacaoDaLinhaMatricula

Namespace InovarProfij

    ''' <summary>
    ''' The vocational enrolments' module lines (LinhaMatriculaModulo): their situation and curricular
    ''' matrix.
    ''' </summary>
    Public Class MatriculasService

        ''' <summary>
        ''' The situation of each module line of the given enrolments and modules (IdDisciplina is the
        ''' module; a line with no situation is 1, with no date 1 January 1900).
        ''' </summary>
        Private Function DaSituacoesLinhasModulos(pksMatriculas As IEnumerable(Of Integer), pksModulos As IEnumerable(Of Integer)) As List(Of SituacaoDaLinhaMatricula)
            Dim lresultado As New List(Of SituacaoDaLinhaMatricula)
            If Not pksMatriculas.Any() OrElse Not pksModulos.Any() Then Return lresultado

            Using dt = DB.Select(LinhaMatriculaModulo.Columns.Fk_Matricula & " AS Fk_Matricula",
                                 LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " AS Fk_SituacaoMatricula",
                                 LinhaMatriculaModulo.Columns.DataSituacao & " AS DataSituacao",
                                 MatrizModular.Columns.Fk_Modulo & " AS Fk_Modulo",
                                 MatrizModular.Columns.Fk_GrupoOpcaoModular & " AS Fk_GrupoOpcaoModular",
                                 OfertaTurnoModulo.Columns.Numero & " AS Numero").From(LinhaMatriculaModulo.Schema).
                                 InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                 InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                                 InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                                 Where(LinhaMatriculaModulo.Columns.Fk_Matricula).In(pksMatriculas.Distinct().ToList()).
                                 And(MatrizModular.Columns.Fk_Modulo).In(pksModulos.Distinct().ToList()).ExecuteDataSet().Tables(0)

                Dim situacoes = EnsinoBasico.UtilService.HashSituacao(dt.AsEnumerable().Select(Function(r) r.Try("Fk_SituacaoMatricula", 1)).Concat({1}).Distinct().ToList())
                For Each r As DataRow In dt.Rows
                    Dim idSituacao As Integer = r.Try("Fk_SituacaoMatricula", 1)
                    lresultado.Add(New SituacaoDaLinhaMatricula With {
                        .IdMatricula = r.Try("Fk_Matricula", 0), .IdDisciplina = r.Try("Fk_Modulo", 0),
                        .IdGrupoOpcaoDisciplinar = r.Try("Fk_GrupoOpcaoModular", 0), .IdSituacao = idSituacao,
                        .DataSituacao = r.Try("DataSituacao", New Date(1900, 1, 1)), .NumeroTurno = r.Try("Numero", 0),
                        .Situacao = If(situacoes.ContainsKey(idSituacao), situacoes(idSituacao).Abreviatura, "")})
                Next
            End Using
            Return lresultado
        End Function

        ''' <summary>
        ''' The situations of the module lines of the given enrolments and modules by "enrolment#module":
        ''' the situation id, its date and its abbreviation, as text.
        ''' </summary>
        Public Function DaListaSituacoesLinhaMatriculaMoludo(pksMatriculas As IEnumerable(Of Integer), pksModulos As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String))
            Dim porChave As New Dictionary(Of String, List(Of String))
            For Each s In DaSituacoesLinhasModulos(pksMatriculas, pksModulos)
                porChave(s.IdMatricula & "#" & s.IdDisciplina) = New List(Of String) From {s.IdSituacao.ToString(), s.DataSituacao.ToString("yyyy-MM-dd"), s.Situacao}
            Next
            Return porChave
        End Function

        ''' <summary>The curricular (modular) matrix of the enrolment's module; 0 when it has none.</summary>
        Public Function DaIDMatrizCurricularPelaMatricula(pkMatricula As Integer, pkModulo As Integer) As Integer
            Return DB.Select(MatrizModular.Columns.Pk_MatrizModular).From(LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkModulo).ExecuteDataSet().Tables(0).FirstCell(0)
        End Function

        ''' <summary>
        ''' A student's grade and alinea of a term in each module given as (module, option group), as
        ''' MatriculasNovoLayoutService.DaNotasAlineasSinteseDoAlunoEDisciplinas gives them for the
        ''' subjects: from the module lines' grade rows (PK_LinhaMatriculaNota holds the module's grade
        ''' row), one entry per module in the order given; modules have no synthesis nor additions.
        ''' </summary>
        Public Function DaNotasAlineasSinteseDoAlunoEModulos(pkMatricula As Integer, modulos As IEnumerable(Of Tuple(Of Integer, Integer)), periodo As Integer, excluiNF As Boolean) As List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina)
            Dim chaves = modulos.ToList()
            If chaves.Count = 0 Then Return New List(Of DALDTOs.DTONotaAlineaSinteseAlunoDisciplina)
            Dim campos As New List(Of String) From {
                MatrizModular.Columns.Fk_Modulo & " Fk_Disciplina",
                MatrizModular.Columns.Fk_GrupoOpcaoModular & " Fk_GrupoOpcaoDisciplinar",
                LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula & " Fk_SituacaoMatricula",
                LinhaMatriculaNotasModulo.Columns.Pk_LinhaMatriculaNotaModulo & " Pk_LinhaMatriculaNota"}
            If periodo >= 1 AndAlso periodo <= 3 Then
                Dim p = Tables.LinhaMatriculaNotasModulo & ".Nota" & periodo & "P"
                campos.AddRange({p & " Nota", p & "Descricao NotaDescricao", p & "Positiva NotaPositiva", Tables.LinhaMatriculaNotasModulo & ".FK_Alinea" & periodo & "Periodo Fk_Alinea"})
            End If
            Dim q = DB.Select(campos.ToArray()).From(LinhaMatriculaModulo.Schema).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                LeftOuterJoin(LinhaMatriculaNotasModulo.Fk_LinhaMatriculaModuloColumn, LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn).
                Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(MatrizModular.Columns.Fk_Modulo).In(chaves.Select(Function(x) x.Item1).Distinct().ToList())
            If excluiNF Then q = q.And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
            Dim linhas As DataTable = q.ExecuteDataSet().Tables(0)

            Dim idsAlineas = linhas.Rows.Cast(Of DataRow).Select(Function(r) r.Try("Fk_Alinea", 0)).Where(Function(x) x > 0).Distinct().ToList()
            Dim alineas = EnsinoBasico.UtilService.HashAvaliacaoAlineas(idsAlineas).ToDictionary(Function(x) x.Key, Function(x) Tuple.Create(x.Value.Valor, x.Value.Descricao))
            Return EnsinoBasico.MatriculasNovoLayoutService.ConstroiNotasAlineasSintese(chaves, linhas, Nothing, alineas)
        End Function

    End Class

End Namespace
