Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
    Partial Public Class MatriculasService

        ''' <summary>
        ''' The term's marks of the enrolments in the subjects, as DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioPropostas
        ''' gives the proposals: one row per enrolment line (Fk_Matricula, Fk_Disciplina, Fk_GrupoOpcaoDisciplinar,
        ''' Fk_TipoDisciplina, ValorNota, DescricaoNota, NotaCriterios), with the mark's paragraph (ValorAlinea,
        ''' DescricaoAlinea). Lines in situation 5 are left out, and only the distribution of the class's own year counts.
        ''' A periodo other than 1, 2 or 3 throws KeyNotFoundException.
        ''' </summary>
        Public Function DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(pksDisciplinas As List(Of Integer), pksMatriculas As List(Of Integer), periodo As Integer, pkTurma As Integer) As DataTable
            ' Each map turns the term number into that term's column name, so only one term's
            ' mark, description, criteria and paragraph columns enter the query. For example,
            ' periodo 2 selects Nota2P, Nota2PDescricao, NotaCriterios2P and Fk_Alinea2Periodo.
            Dim notas As New Dictionary(Of Integer, String) From {{1, LinhaMatriculaNota.Columns.Nota1P}, {2, LinhaMatriculaNota.Columns.Nota2P}, {3, LinhaMatriculaNota.Columns.Nota3P}}
            Dim descricoes As New Dictionary(Of Integer, String) From {{1, LinhaMatriculaNota.Columns.Nota1PDescricao}, {2, LinhaMatriculaNota.Columns.Nota2PDescricao}, {3, LinhaMatriculaNota.Columns.Nota3PDescricao}}
            Dim criterios As New Dictionary(Of Integer, String) From {{1, LinhaMatriculaNota.Columns.NotaCriterios1P}, {2, LinhaMatriculaNota.Columns.NotaCriterios2P}, {3, LinhaMatriculaNota.Columns.NotaCriterios3P}}
            Dim alineas As New Dictionary(Of Integer, String) From {{1, LinhaMatriculaNota.Columns.Fk_Alinea1Periodo}, {2, LinhaMatriculaNota.Columns.Fk_Alinea2Periodo}, {3, LinhaMatriculaNota.Columns.Fk_Alinea3Periodo}}

            ' Fixed aliases give the table the same column names for every term. Callers read
            ' ValorNota, DescricaoNota, NotaCriterios and Fk_Alinea without knowing which term was
            ' asked for.
            Dim campos = String.Join(", ", LinhaMatricula.Columns.Fk_Matricula & " Fk_Matricula", MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar", CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " Fk_TipoDisciplina",
                                     notas.Item(periodo) & " ValorNota", descricoes.Item(periodo) & " DescricaoNota", criterios.Item(periodo) & " NotaCriterios", alineas.Item(periodo) & " Fk_Alinea")

            ' DISTINCT removes identical rows that the DistribuicaoCurricular join can repeat. The
            ' LEFT JOINs keep lines with no grade row or no subject-type match, leaving those
            ' columns null. The enrolment and subject keys are written into the text by BuildIN,
            ' while the class goes in as a parameter.
            Dim sqlstr As String = "SELECT DISTINCT " & campos &
                  " FROM " & Tables.LinhaMatricula &
                  " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                  " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                  " JOIN " & Tables.Turma & " ON " & OfertaCurricular.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma &
                  " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                  " JOIN " & Tables.DistribuicaoCurricular & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName &
                  " LEFT JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula &
                  " LEFT JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn.QualifiedName &
                  " WHERE " & LinhaMatricula.Columns.Fk_Matricula & " IN " & GLOBAL_.UtilService.BuildIN(pksMatriculas, "") & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(pksDisciplinas, "") &
                  " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 " &
                  " AND " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " = " & Turma.Fk_AnoColumn.QualifiedName &
                  " AND " & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma"

            Dim dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlstr, SQL.Parameter(Of Integer)("pkTurma", pkTurma))
            ' These two columns are not in the query. They are filled below from the paragraph
            ' lookup.
            dt.Columns.Add("ValorAlinea", GetType(String))
            dt.Columns.Add("DescricaoAlinea", GetType(String))

            Dim servicoUtil As New GLOBAL_.UtilService
            For Each dr As DataRow In dt.Rows
                ' A null from the LEFT JOINs becomes 0, so that CInt and the distinct-key read
                ' below see integers. A 0 here means no paragraph or no subject type.
                dr("Fk_Alinea") = servicoUtil.TryGetValue(Of Integer)(dr("Fk_Alinea"), 0)
                dr("Fk_TipoDisciplina") = servicoUtil.TryGetValue(Of Integer)(dr("Fk_TipoDisciplina"), 0)
            Next
            ' All paragraphs are fetched once for the distinct keys in the table, rather than once
            ' per row.
            Dim hashAlineas = EnsinoBasico.UtilService.HashAvaliacaoAlineas(dt.Distinct(Of Int32)("Fk_Alinea"))
            For Each dr As DataRow In dt.Rows
                Dim pkAlinea As Integer = CInt(dr("Fk_Alinea"))
                ' A key of 0, or a key the lookup did not return, gives no paragraph. For example,
                ' a line with no grade row reaches here with Fk_Alinea 0, and both of its
                ' paragraph columns become empty strings.
                Dim alinea = If(pkAlinea > 0 AndAlso hashAlineas.ContainsKey(pkAlinea), hashAlineas.Item(pkAlinea), Nothing)
                dr("ValorAlinea") = If(alinea Is Nothing, "", alinea.Valor)
                dr("DescricaoAlinea") = If(alinea Is Nothing, "", alinea.Descricao)
            Next
            ' Accepting the edits made by the loops clears their modified state, so the caller
            ' gets a table with no pending changes.
            dt.AcceptChanges()
            Return dt
        End Function

    End Class
End Namespace
