' Reads enrolment data for the basic-education enrolment service and shapes it for callers. The
' first two methods each run a single query and resolve situation ids to abbreviations through a
' catalogue from UtilService.HashSituacao. That catalogue always includes id 1 because 1 is the
' fallback id for rows with no situation. The third method merges grades from enrolment lines and
' from curricular additions into one DataTable. It copies the requested period's values into
' shared columns and adds alínea text and a memoised evaluation order to each row.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports InovarDal
Imports TalroZo.EnsinoBasico
Imports System.Data.SqlClient
Imports System.Data
Imports MilaLia.Core.Extensions.Data
Imports System.Transactions
Imports TalroZo.Models.Enumerations.Avaliacao
Imports MilaLia.Core.Extensions
Imports TalroZo.GLOBAL_
Imports TalroZo.Models
Imports MilaLia.Core.Extensions.StringExt

Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService
#Region "QUERIES"

    ''' <summary>
    ''' Returns one entry per enrolment line of the given enrolment, with the discipline and option
    ''' group reached through OfertaTurno, OfertaCurricular and MatrizCurricular. An enrolment with
    ''' no lines returns an empty list.
    ''' </summary>
    Public Function DaListaSituacoesLinhaMatricula(pkMatricula As Integer) As List(Of SituacaoDaLinhaMatricula)

        Dim lresultado As New List(Of SituacaoDaLinhaMatricula)
        Dim hashCatalogoSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula)

        Using dt = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula + " AS Fk_SituacaoMatricula",
                             LinhaMatricula.Columns.DataSituacao + " AS DataSituacao",
                             MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar",
                             MatrizCurricular.Columns.Fk_Disciplina + " AS Fk_Disciplina").From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet().Tables(0)

            ' Id 1 is added to the distinct ids because rows with a null situation fall back to 1
            ' below, so the catalogue lookup on each row needs that key too.
            hashCatalogoSituacao = UtilService.HashSituacao(dt.Distinct("Fk_SituacaoMatricula").Concat({1}).ToList)

            For Each item As DataRow In dt.Rows
                Dim idDisciplina = item.Try("Fk_Disciplina", 0)
                Dim IdGrupoOpcaoDisciplinar = item.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim idSituacao As Integer = item.Try("Fk_SituacaoMatricula", 1)
                ' A null situation date becomes 1 January 1900 rather than being left empty.
                Dim dataSituacao As Date = item.Try("DataSituacao", New Date(1900, 1, 1))
                ' Indexes the catalogue directly, so an id that HashSituacao does not return
                ' raises KeyNotFoundException instead of giving an empty abbreviation.
                Dim descricao As String = hashCatalogoSituacao(idSituacao).Abreviatura
                lresultado.Add(New SituacaoDaLinhaMatricula With {.DataSituacao = dataSituacao, .IdDisciplina = idDisciplina, .IdGrupoOpcaoDisciplinar = IdGrupoOpcaoDisciplinar, .IdMatricula = pkMatricula, .IdSituacao = idSituacao, .Situacao = descricao})
            Next

        End Using

        Return lresultado

    End Function

    ''' <summary>
    ''' Método que devolve dicionário da adição curricular do aluno
    ''' KEY - string - Fk_Matricula + "#" + Fk_Disciplina
    ''' VALUE - List(Of String)
    '''      -0 - Fk_SituacaoMatricula
    '''      -1 - DataSituacao
    '''      -2 - AbreviaturaSituacaoMatricula
    ''' </summary>
    Public Function DaListaSituacoesAdicaoCurricular(pksMatriculas As List(Of Integer), pksDisciplinas As List(Of Integer)) As Dictionary(Of String, List(Of String))

        ' Both filters are applied together, so only additions whose enrolment and discipline are
        ' both in the given lists are returned.
        Dim dicDisciplinas As New Dictionary(Of String, List(Of String))
        Dim dtADC As DataTable = DB.Select(AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula + " AS Fk_SituacaoMatricula",
                                           AdicaoCurriculoAluno.Columns.DataSituacao + " AS DataSituacao",
                                           AdicaoCurriculoAluno.Columns.Fk_Matricula + " AS Fk_Matricula",
                                           AdicaoCurriculoAluno.Columns.Fk_Disciplina + " AS Fk_Disciplina").From(AdicaoCurriculoAluno.Schema).Where(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas).And(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).ExecuteDataSet().Tables(0)
        ' As in the enrolment-line method, id 1 is forced into the catalogue because it is the
        ' default situation for null rows.
        Dim hashCatalogoSituacao = UtilService.HashSituacao(dtADC.Distinct(Of Integer)("Fk_SituacaoMatricula").Concat({1}).ToList)
        Dim utils As New TalroZo.GLOBAL_.UtilService

        For Each dr As DataRow In dtADC.Rows

            ' Builds the key as enrolment id, "#", discipline id; for example, enrolment 120 with
            ' discipline 7 gives "120#7". If two rows share a key, the later row overwrites the
            ' earlier one.
            Dim chave As String = CInt(dr("Fk_Matricula")) & "#" & CInt(dr("Fk_Disciplina"))

            Dim lInformacoes As New List(Of String)
            Dim idSituacao As Integer = utils.TryGetValue(Of Integer)(dr("Fk_SituacaoMatricula"), 1)
            ' The integer id is stored as its string form, so every value in the list is text in
            ' the documented order: id, date, abbreviation.
            lInformacoes.Add(idSituacao)
            ' A null date is stored as an empty string; other dates keep the textual form given by
            ' TryGetValue.
            lInformacoes.Add(utils.TryGetValue(Of String)(dr("DataSituacao"), ""))
            lInformacoes.Add(hashCatalogoSituacao(idSituacao).Abreviatura)

            dicDisciplinas(chave) = lInformacoes
        Next

        Return dicDisciplinas

    End Function

    Friend Function DaListaNotasEAlineasPorMatriculasEDisciplinasComNotasInternas(pksDisciplinas As IEnumerable(Of Integer), pksMatriculas As IEnumerable(Of Integer), periodo As Integer) As DataTable

        ' Grades come through a left outer join, so enrolment lines without a grade row still
        ' appear with null grade columns. Lines whose situation is 5 are excluded.
        Dim dt = DB.Select(Matricula.Pk_MatriculaColumn.Group("Fk_Matricula"), MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"), MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"), Matricula.AlunoPIEFColumn.Group("PIEF"), LinhaMatriculaNota.Nota1PColumn.Group("Nota1P"), LinhaMatriculaNota.Nota2PColumn.Group("Nota2P"), LinhaMatriculaNota.Nota3PColumn.Group("Nota3P"), LinhaMatriculaNota.Nota1PDescricaoColumn.Group("NotaDescricao1P"), LinhaMatriculaNota.Nota2PDescricaoColumn.Group("NotaDescricao2P"), LinhaMatriculaNota.Nota3PDescricaoColumn.Group("NotaDescricao3P"), LinhaMatriculaNota.Nota1PPositivaColumn.Group("Nota1PPositiva"), LinhaMatriculaNota.Nota2PPositivaColumn.Group("Nota2PPositiva"), LinhaMatriculaNota.Nota3PPositivaColumn.Group("Nota3PPositiva"), LinhaMatriculaNota.Fk_Alinea1PeriodoColumn.Group("FK_Alinea1P"), LinhaMatriculaNota.Fk_Alinea2PeriodoColumn.Group("FK_Alinea2P"), LinhaMatriculaNota.Fk_Alinea3PeriodoColumn.Group("FK_Alinea3P"), LinhaMatricula.TransitaAnoColumn.Group("Transita"), Matricula.Fk_NivelColumn.Group("AnoId"), LinhaMatriculaNota.Nota1PFantasiaColumn.Group("Nota1PInterna"), LinhaMatriculaNota.Nota2PFantasiaColumn.Group("Nota2PInterna"), LinhaMatriculaNota.Nota3PFantasiaColumn.Group("Nota3PInterna")).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).Where(Matricula.Columns.Pk_Matricula).In(pksMatriculas).And(MatrizCurricular.Columns.Fk_Disciplina).In(pksDisciplinas).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).ExecuteDataSet().Tables(0)

        'adiciona as linhas da adição curricular
        Dim dt2 = DB.Select(AdicaoCurriculoAluno.Fk_MatriculaColumn.Group("Fk_Matricula"), AdicaoCurriculoAluno.Fk_DisciplinaColumn.Group("Fk_Disciplina"), AdicaoCurriculoAluno.Nota1PColumn.Group("Nota1P"), AdicaoCurriculoAluno.Nota2PColumn.Group("Nota2P"), AdicaoCurriculoAluno.Nota3PColumn.Group("Nota3P"), AdicaoCurriculoAluno.Nota1PDescricaoColumn.Group("NotaDescricao1P"), AdicaoCurriculoAluno.Nota2PDescricaoColumn.Group("NotaDescricao2P"), AdicaoCurriculoAluno.Nota3PDescricaoColumn.Group("NotaDescricao3P"), AdicaoCurriculoAluno.Nota1PPositivaColumn.Group("Nota1PPositiva"), AdicaoCurriculoAluno.Nota2PPositivaColumn.Group("Nota2PPositiva"), AdicaoCurriculoAluno.Nota3PPositivaColumn.Group("Nota3PPositiva"), AdicaoCurriculoAluno.Fk_Alinea1PeriodoColumn.Group("FK_Alinea1P"), AdicaoCurriculoAluno.Fk_Alinea2PeriodoColumn.Group("FK_Alinea2P"), AdicaoCurriculoAluno.Fk_Alinea3PeriodoColumn.Group("FK_Alinea3P"), Matricula.Fk_NivelColumn.Group("AnoId"), AdicaoCurriculoAluno.Nota1PFantasiaColumn.Group("Nota1PInterna"), AdicaoCurriculoAluno.Nota2PFantasiaColumn.Group("Nota2PInterna"), AdicaoCurriculoAluno.Nota3PFantasiaColumn.Group("Nota3PInterna")).From(AdicaoCurriculoAluno.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn).Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas).ExecuteDataSet().Tables(0)
        ' The addition rows use the same aliases, so Merge appends them into the same columns.
        ' Columns they lack, such as Fk_GrupoOpcaoDisciplinar, PIEF and Transita, are left null
        ' there, which is why the loop below sets defaults for them.
        dt.Merge(dt2)

        'Adiciona colunas para ter os valores de acordo com o periodo pedido
        dt.Columns.Add("Fk_Alinea", GetType(Integer))
        ' The added columns hold the values for the one requested period, so callers read a single
        ' set of columns whatever period was asked for.
        dt.Columns.Add("ValorNota", GetType(String))
        dt.Columns.Add("DescricaoNota", GetType(String))
        dt.Columns.Add("NotaPositiva", GetType(Boolean))
        dt.Columns.Add("ValorAlinea", GetType(String))
        dt.Columns.Add("DescricaoAlinea", GetType(String))
        dt.Columns.Add("OrdemNota", GetType(Integer))

        ' Commits the merged rows so later edits to each row start from an unchanged state.
        dt.AcceptChanges()

        'Pre vai buscar todas as alineas usadas
        Dim hashAlineas = UtilService.HashAvaliacaoAlineas(New List(Of Integer)() {dt.Distinct("FK_Alinea1P"), dt.Distinct("FK_Alinea2P"), dt.Distinct("FK_Alinea3P")}.SelectMany(Function(x) x))

        Dim exameSrv As New ExamesService
        Dim utils As New TalroZo.GLOBAL_.UtilService
        Dim lNota As New Dictionary(Of String, Integer)
        Dim avaliacaoSrv As New AvaliacaoService

        ' Each row ends up with the values for the requested period in the shared columns. PIEF
        ' rows marked as transiting may take values from another period instead.
        For Each dr As DataRow In dt.Rows

            dr("Fk_GrupoOpcaoDisciplinar") = dr.Try("Fk_GrupoOpcaoDisciplinar", 0)
            dr("PIEF") = dr.Try("PIEF", False)
            ' Column names are built from the period number; for example, periodo = 2 reads
            ' Nota2P, NotaDescricao2P, Nota2PPositiva and FK_Alinea2P.
            dr("ValorNota") = dr.Try("Nota" + periodo.ToString & "P")
            dr("DescricaoNota") = dr.Try("NotaDescricao" + periodo.ToString & "P")
            dr("NotaPositiva") = dr.Try("Nota" + periodo.ToString & "PPositiva", False)
            dr("Fk_Alinea") = dr.Try("FK_Alinea" & periodo & "P", 0)

            ' PIEF rows that transit ignore the requested period and take the grade from the last
            ' period that has grades, as chosen by ExamesService.
            If dr.Try("PIEF", False) AndAlso dr.Try("Transita", False) Then
                Dim ultimoPeriodoComNotas = exameSrv.DaUltimoPeriodoComNotas(True, dr.Try("Nota1P"), dr.Try("Nota2P"), dr.Try("Nota3P"))
                dr("ValorNota") = dr.Try("Nota" + ultimoPeriodoComNotas.ToString & "P")
                dr("DescricaoNota") = dr.Try("NotaDescricao" + ultimoPeriodoComNotas.ToString & "P")
                dr("NotaPositiva") = dr.Try("Nota" + ultimoPeriodoComNotas.ToString & "PPositiva", False)


                ' An alínea id of "0" is blanked so that ExamesService treats that period as
                ' having no alínea.
                Dim alinea1P = If(dr.Try("FK_Alinea1P") = "0", "", dr.Try("FK_Alinea1P"))
                Dim alinea2P = If(dr.Try("FK_Alinea2P") = "0", "", dr.Try("FK_Alinea2P"))
                Dim alinea3P = If(dr.Try("FK_Alinea3P") = "0", "", dr.Try("FK_Alinea3P"))

                dr("Fk_Alinea") = utils.CInteger(exameSrv.DaUltimaNotaPeriodo(True, alinea1P, alinea2P, alinea3P))

                ' Loads the enrolment and its class one row at a time to get the school year,
                ' which adds database reads for every PIEF row that transits.
                Dim m As New Matricula(dr.Try("Fk_Matricula", 0))
                Dim t As New Turma(m.Fk_Turma)

                'a partir de 2015/16 a transicao so ocorre depois de se ver se o aluno usou a opcao de autopromovido.
                If t.AnoLectivo >= 2015 Then
                    Dim ultimoPeriodoComNotasDoAluno = exameSrv.DaUltimoPeriodoComNotas(True, dr.Try("Nota1P"), dr.Try("Nota2P"), dr.Try("Nota3P"))
                    Dim ultimoPeriodoComNotasDaDisciplinaExterna = exameSrv.DaUltimoPeriodoComNotas(True, alinea1P, alinea2P, alinea3P)

                    ' Whichever source stops earlier is cleared. For example, if grades stop at
                    ' period 2 and alíneas run to period 3, the grade fields are emptied and the
                    ' alínea is kept. If both stop in the same period, both are kept.
                    If (ultimoPeriodoComNotasDoAluno < ultimoPeriodoComNotasDaDisciplinaExterna) Then
                        'nao mete as notas internas
                        dr("ValorNota") = ""
                        dr("DescricaoNota") = ""
                        dr("NotaPositiva") = False

                    End If

                    ' Setting the alínea to 0 makes the catalogue lookup below find no entry, so
                    ' its value and description become empty strings.
                    If (ultimoPeriodoComNotasDaDisciplinaExterna < ultimoPeriodoComNotasDoAluno) Then
                        'nao mete as alineas
                        dr("Fk_Alinea") = 0
                    End If
                End If

            End If

            ' The catalogue was built from all three period columns, so an alínea taken from any
            ' period can be found. Id 0, or an id that is not present, leaves both fields empty.
            Dim fkAlinea As Integer = dr("Fk_Alinea")
            Dim valorAlinea As String = ""
            Dim descricaoAlinea As String = ""
            If hashAlineas.ContainsKey(fkAlinea) Then
                Dim alinea = hashAlineas(fkAlinea)
                valorAlinea = alinea.Valor
                descricaoAlinea = alinea.Descricao
            End If
            dr("ValorAlinea") = valorAlinea
            dr("DescricaoAlinea") = descricaoAlinea

            'Mete valor da ordem da avaliação
            Dim valorNota As String = dr.Try("ValorNota")
            Dim descricaoNota As String = dr.Try("DescricaoNota")
            Dim pkNivel As Integer = dr.Try("AnoId", 0)
            ' Builds a cache key from grade value, description and level, joined with "::". For
            ' example, grade "4" with an empty description at level 7 gives "4::::7", so
            ' GetOrdemAvaliacao runs once for each distinct combination.
            Dim chave = String.Join("::", New Object() {valorNota, descricaoNota, pkNivel})
            If Not lNota.ContainsKey(chave) Then lNota(chave) = avaliacaoSrv.GetOrdemAvaliacao(valorNota, descricaoNota, pkNivel)
            dr("OrdemNota") = lNota(chave)
            ' Commits each row's edits so the returned table shows no pending modifications.
            dr.AcceptChanges()
        Next

        dt.AcceptChanges()

        Return dt

    End Function

#End Region

End Class
End Namespace
