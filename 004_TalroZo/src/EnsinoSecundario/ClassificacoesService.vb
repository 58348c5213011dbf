' Builds the list of subjects one student has in one class, with period grades and secondary-level
' final and exam marks, and provides two weighted-average formulas. The main method runs two
' parameterised queries on the basic-education connection. The first reads subjects reached
' through the student's enrolment lines. The second reads subjects added to the student's
' curriculum. Enrolment situation descriptions for both result sets are fetched in one lookup, and
' then each row becomes a DTO. The two Shared averaging functions keep no state and are not called
' by the query path.
Imports System.Linq
Imports SubSonic
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports InovarDal.DALENSINOBASICO
Imports InovarDal
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
''' <summary>
''' Holds no fields, so each call works only on its arguments and what the database returns.
''' </summary>
Public Class ClassificacoesService

#Region "General"

    ''' <summary>
    ''' Passes True for mostrarTodasDiscRegAval, so the MostraEmRegistosAvaliacao filter is never
    ''' added and every subject in the class's curriculum is returned.
    ''' </summary>
    Public Function DaListaDisciplinasAlunoTurmaComNotas(ByVal pkTurma As Integer, ByVal pkAluno As Integer, ByVal soMatriculado As Boolean) As List(Of DTODisciplinasAlunosComNotasSecundario)

        Return DaListaDisciplinasAlunoTurmaComNotas(pkTurma, pkAluno, soMatriculado, True)
    End Function

    ''' <summary>
    ''' Returns the enrolment-line subjects first, ordered by curriculum order. Added-curriculum
    ''' subjects follow in whatever order the second query yields, since that query has no ORDER BY.
    ''' With soMatriculado False, no situation filter is applied to either query.
    ''' </summary>
    Public Function DaListaDisciplinasAlunoTurmaComNotas(ByVal pkTurma As Integer, ByVal pkAluno As Integer, ByVal soMatriculado As Boolean, ByVal mostrarTodasDiscRegAval As Boolean) As List(Of DTODisciplinasAlunosComNotasSecundario)

        Dim lista As New List(Of DTODisciplinasAlunosComNotasSecundario)

        ' ----------------------------------------------------------------------------------------------------------------------------------------------
        ' NOTAS LANÇADAS
        ' ----------------------------------------------------------------------------------------------------------------------------------------------

        ' ####################################################################################
        ' PK, nome, FkTipoAvaliacao, tipo disciplina, grupo opção, situação matrícula
        ' ####################################################################################
        Dim colunas As String = String.Join(", ", New String() {Disciplina.Columns.NomeExtenso,
                                                                 DistribuicaoCurricular.Columns.Fk_TipoAvaliacao,
                                                                 LinhaMatriculaNota.Columns.Nota1P,
                                                                 LinhaMatriculaNota.Columns.Fk_Alinea1Periodo,
                                                                 LinhaMatriculaNota.Columns.Nota2P,
                                                                 LinhaMatriculaNota.Columns.Fk_Alinea2Periodo,
                                                                 LinhaMatriculaNota.Columns.Nota3P,
                                                                 LinhaMatriculaNota.Columns.Fk_Alinea3Periodo,
                                                                 LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota,
                                                                 LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_Cif,
                                                                 LinhaMatriculaNotasSecundario.Columns.NotaCF,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_Cfd,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno,
                                                                 LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno,
                                                                 LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao,
                                                                 LinhaMatricula.Columns.Pk_LinhaMatricula,
                                                                 Disciplina.Columns.Pk_Disciplina,
                                                                 "MC." & MatrizCurricular.Columns.Ordem,
                                                                 LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                                                 "MC." & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                                 "CTD." & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                                                                 LinhaMatriculaNota.Columns.Nota1PDescricao,
                                                                 LinhaMatriculaNota.Columns.Nota1PPositiva,
                                                                 LinhaMatriculaNota.Columns.Nota2PDescricao,
                                                                 LinhaMatriculaNota.Columns.Nota2PPositiva,
                                                                 LinhaMatriculaNota.Columns.Nota3PDescricao,
                                                                 LinhaMatriculaNota.Columns.Nota3PPositiva
                                                                 })

        ' LEFT OUTER JOINs keep a subject even when no grade or secondary-grade row exists yet,
        ' and its grade columns then come back NULL. Because the join to DistribuicaoCurricular is
        ' INNER, a curriculum entry with no distribution row is dropped. Student and class are
        ' bound as parameters, and only generated column and table names are concatenated.
        Dim sqlQuery As String = "SELECT " & colunas & " FROM " & Tables.Disciplina &
                " INNER JOIN " & Tables.MatrizCurricular & " MC ON " & Disciplina.Columns.Pk_Disciplina & " = " & MatrizCurricular.Columns.Fk_Disciplina &
                " INNER JOIN " & Tables.OfertaCurricular & " OC ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & OfertaCurricular.Columns.Fk_MatrizCurricular &
                " INNER JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular &
                " INNER JOIN " & Tables.LinhaMatricula & " ON " & OfertaTurno.Columns.Pk_OfertaTurno & " = " & LinhaMatricula.Columns.Fk_OfertaTurno &
                " LEFT OUTER JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula &
                " LEFT OUTER JOIN " & Tables.LinhaMatriculaNotasSecundario & " ON " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = " & LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas &
                " INNER JOIN " & Tables.Matricula & " M ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula &
                " INNER JOIN " & Tables.DistribuicaoCurricular & " DC ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = DC." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular &
                " LEFT OUTER JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " CTD ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = CTD." & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular &
                " WHERE (" & Matricula.Columns.Fk_Aluno & " = @pkAluno) AND (OC." & OfertaCurricular.Columns.Fk_Turma & " = @pkTurma)"

        If (soMatriculado) Then
            ' Keeps only rows whose line situation is one of the codes 1 or 8 and whose enrolment
            ' situation is one of 1, 6 or 8. The second query below never gets this filter.
            sqlQuery &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8) AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6, 8)"
        End If

        If (Not mostrarTodasDiscRegAval) Then
            ' Hides curriculum entries whose MostraEmRegistosAvaliacao is 0.
            sqlQuery &= " AND " & MatrizCurricular.Columns.MostraEmRegistosAvaliacao & " <> 0 "
        End If

        ' Grouping by every selected column collapses rows that are identical in all of them. This
        ' removes duplicates that the extra joins (distribution, type correspondence) can produce
        ' for the same subject. Rows that differ in any selected column, for example two different
        ' type correspondences, still appear separately.
        sqlQuery &= " GROUP BY " & colunas & " ORDER BY MC." & MatrizCurricular.Columns.Ordem

        ' Easy conversions
        Dim c As New GLOBAL_.UtilService()

        ' Fazer a query --------------------------------------------------------
        Dim tableNotas As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkTurma", pkTurma))

        ' ----------------------------------------------------------------------------------------------------------------------------------------------
        ' NOTAS POR APURAR
        ' ----------------------------------------------------------------------------------------------------------------------------------------------
        ' Nome e PK da disciplina
        Dim defaultAdicaoSql As String = DB.Select(Disciplina.Columns.NomeExtenso, Disciplina.Columns.Pk_Disciplina, Tables.AdicaoCurriculoAluno & ".*") _
            .From(Disciplina.Schema) _
            .InnerJoin(AdicaoCurriculoAluno.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn) _
            .BuildSqlStatement()

        ' Filters on the Matricula columns for student and class. The enrolment-line query above
        ' instead reaches the class through the curriculum offer.
        sqlQuery = defaultAdicaoSql & " WHERE " & Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno AND " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma"

        ' Query
        Dim tableNotasPorApurar As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkTurma", pkTurma))

        ' ------------------------------------------------------------------------------------------
        ' Evitar N+1 query
        Dim situacoes As Dictionary(Of Int32, InovarDal.DALMISI.SituacaoMatricula) = TalroZo.EnsinoBasico.UtilService.HashSituacao(tableNotas.Distinct(Of Int32)(LinhaMatricula.Columns.Fk_SituacaoMatricula).Concat(tableNotasPorApurar.Distinct(Of Int32)(AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula)).ToList())

        ' Obter o ID do curso da turma
        Dim serviceCurso As New TalroZo.EnsinoBasico.CurriculosService()
        Dim dtoCurso As DTOCursoTurma = serviceCurso.DaCursoDaTurma(pkTurma)

        ' Each row of the enrolment-line query becomes one DTO and is passed False in the flag
        ' position where the added-curriculum loop passes True.
        For Each row As DataRow In tableNotas.Rows

            ' Obter dados da disciplina
            Dim pkDisciplina As Int32 = c.TryGetValue(Of Int32)(row(Disciplina.Columns.Pk_Disciplina), Nothing)
            ' The type correspondence is a LEFT JOIN, so this column can be NULL for subjects
            ' without a correspondence row.
            Dim fkTipoDisciplina As Int32 = c.TryGetValue(Of Int32)(row(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina), Nothing)
            ' This option-group key drives the name suffix chosen below.
            Dim fkGrupoOpcao As Int32 = c.TryGetValue(Of Int32)(row(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar), Nothing)
            ' The situation key read here is the enrolment line's, not the enrolment's, so it is
            ' what the description lookup below resolves.
            Dim fkSituacaoMatricula As Int32 = c.TryGetValue(Of Int32)(row(LinhaMatricula.Columns.Fk_SituacaoMatricula), Nothing)

            Dim descrSituacaoMatricula As String = ""
            ' Checking the key first means a situation missing from the lookup leaves the
            ' description empty instead of throwing KeyNotFoundException.
            If (situacoes.ContainsKey(fkSituacaoMatricula)) Then
                descrSituacaoMatricula = situacoes(fkSituacaoMatricula).Descricao
            End If

            Dim disciplinaNomeExtenso = ""
            ' Option groups 25, 26 and 43 append the suffixes " (LEI)", " (LEII)" and " (LEIII)"
            ' to the subject name. For example, a row with group 26 gets " (LEII)". Any other
            ' value appends nothing.
            Select Case fkGrupoOpcao
                Case 25
                    disciplinaNomeExtenso = " (LEI)"
                Case 26
                    disciplinaNomeExtenso = " (LEII)"
                Case 43
                    disciplinaNomeExtenso = " (LEIII)"
            End Select

            ' Period grades, their descriptions and their positive flags come from the grade row.
            ' CIF and the two exam marks are read as integers and then converted to String. NotaCF
            ' is read directly as a string with "" as its fallback.
            Dim dto As New DTODisciplinasAlunosComNotasSecundario(pkDisciplina, CType(row(Disciplina.Columns.NomeExtenso), String) & disciplinaNomeExtenso, c.TryGetValue(Of Integer)(row(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao), Nothing), DataRows.Try(row, LinhaMatriculaNota.Columns.Nota1P), c.TryGetValue(Of Integer)(row(LinhaMatriculaNota.Columns.Fk_Alinea1Periodo), Nothing), DataRows.Try(row, LinhaMatriculaNota.Columns.Nota2P), c.TryGetValue(Of Integer)(row(LinhaMatriculaNota.Columns.Fk_Alinea2Periodo), Nothing), DataRows.Try(row, LinhaMatriculaNota.Columns.Nota3P), c.TryGetValue(Of Integer)(row(LinhaMatriculaNota.Columns.Fk_Alinea3Periodo), Nothing), c.TryGetValue(Of Integer)(row(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota), Nothing), c.TryGetValue(Of Integer)(row(LinhaMatricula.Columns.Pk_LinhaMatricula), Nothing), fkSituacaoMatricula, descrSituacaoMatricula, False, CType(c.TryGetValue(Of Integer)(row(LinhaMatriculaNotasSecundario.Columns.Nota_Cif), Nothing), String), CType(c.TryGetValue(Of Integer)(row(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1), Nothing), String), CType(c.TryGetValue(Of Integer)(row(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2), Nothing), String), c.TryGetValue(Of String)(row(LinhaMatriculaNotasSecundario.Columns.NotaCF), ""), c.TryGetValue(Of Integer)(row(LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao), Nothing), c.TryGetValue(Of Integer)(row(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario), Nothing), fkGrupoOpcao, fkTipoDisciplina, DataRows.Try(row, LinhaMatriculaNota.Columns.Nota1PDescricao), DataRows.Try(Of Boolean)(row, LinhaMatriculaNota.Columns.Nota1PPositiva, False), DataRows.Try(row, LinhaMatriculaNota.Columns.Nota2PDescricao), DataRows.Try(Of Boolean)(row, LinhaMatriculaNota.Columns.Nota2PPositiva, False), DataRows.Try(row, LinhaMatriculaNota.Columns.Nota3PDescricao), DataRows.Try(Of Boolean)(row, LinhaMatriculaNota.Columns.Nota3PPositiva, False))

            ' Atribuição dos exames externos
            dto.NotaExameExt1 = DataRows.Try(Of String)(row, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, "")
            ' External exam marks are assigned after construction because the DTO constructor
            ' takes no parameters for them.
            dto.NotaExameExt2 = DataRows.Try(Of String)(row, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, "")

            'Distribuição das classificações dos exames de 1ª época nas respectivas classificações 1 e classificação 2ª época
            dto.NotaExameExt1Pontos = DataRows.Try(Of String)(row, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno, "")
            ' The point-scale versions of the external exam marks are set alongside the
            ' grade-scale ones, again with "" as the fallback.
            dto.NotaExameExt2Pontos = DataRows.Try(Of String)(row, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno, "")

            ' The internal exam point marks are filled the same way, so all four point fields are
            ' strings and never NULL-valued Objects.
            dto.NotaExame1Pontos = DataRows.Try(Of String)(row, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos, "")
            dto.NotaExame2Pontos = DataRows.Try(Of String)(row, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos, "")

            lista.Add(dto)

        Next

        ' Rows from the added-curriculum query are appended after all enrolment-line rows and are
        ' flagged True.
        For Each row As DataRow In tableNotasPorApurar.Rows

            ' Added rows carry their own situation key, which is one of the keys included when the
            ' lookup dictionary was built.
            Dim fkSituacaoMatricula As Int32 = c.TryGetValue(Of Int32)(row(AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula), Nothing)

            Dim descrSituacaoMatricula As String = ""

            If (situacoes.ContainsKey(fkSituacaoMatricula)) Then
                descrSituacaoMatricula = situacoes(fkSituacaoMatricula).Descricao
            End If

            ' The added-curriculum primary key goes in the position where the first loop passes
            ' the grade-row key. The enrolment-line key is 0, because these subjects have no
            ' enrolment line. The CIF, exam and final-grade strings are empty, and the
            ' secondary-grade key, option group and subject type are all 0, so no name suffix
            ' applies. Pk_Disciplina and NomeExtenso are cast directly instead of going through
            ' TryGetValue.
            lista.Add(New DTODisciplinasAlunosComNotasSecundario(CType(row(Disciplina.Columns.Pk_Disciplina), Integer), CType(row(Disciplina.Columns.NomeExtenso), String), c.TryGetValue(Of Int32)(row(AdicaoCurriculoAluno.Columns.Fk_TipoAvaliacao), Nothing), DataRows.Try(row, AdicaoCurriculoAluno.Columns.Nota1P), c.TryGetValue(Of Int32)(row(AdicaoCurriculoAluno.Columns.Fk_Alinea1Periodo), Nothing), DataRows.Try(row, AdicaoCurriculoAluno.Columns.Nota2P), c.TryGetValue(Of Int32)(row(AdicaoCurriculoAluno.Columns.Fk_Alinea2Periodo), Nothing), DataRows.Try(row, AdicaoCurriculoAluno.Columns.Nota3P), c.TryGetValue(Of Int32)(row(AdicaoCurriculoAluno.Columns.Fk_Alinea3Periodo), Nothing), c.TryGetValue(Of Int32)(row(AdicaoCurriculoAluno.Columns.Pk_AdicaoCurriculoAluno), Nothing), 0, fkSituacaoMatricula, descrSituacaoMatricula, True, "", "", "", "", DataRows.Try(row, AdicaoCurriculoAluno.Columns.Fk_Avaliacao, 0), 0, 0, 0, DataRows.Try(row, AdicaoCurriculoAluno.Columns.Nota1PDescricao), DataRows.Try(Of Boolean)(row, AdicaoCurriculoAluno.Columns.Nota1PPositiva, False), DataRows.Try(row, AdicaoCurriculoAluno.Columns.Nota2PDescricao), DataRows.Try(Of Boolean)(row, AdicaoCurriculoAluno.Columns.Nota2PPositiva, False), DataRows.Try(row, AdicaoCurriculoAluno.Columns.Nota3PDescricao), DataRows.Try(Of Boolean)(row, AdicaoCurriculoAluno.Columns.Nota3PPositiva, False)))
        Next

        ' The returned list is new on each call, and it is empty when neither query returns rows.
        Return lista

    End Function

    ''' <summary>
    ''' Weighs the internal classification at 70% and the exam at 30%.
    ''' </summary>
    Public Shared Function CalculaMedia(ByVal cif As Decimal, ByVal notaExame As Decimal) As Integer
        ' The CIF is rounded to a whole number, away from zero, before it is weighted. For
        ' example, 13.5 becomes 14, whereas default banker's rounding would give 14 here but 12
        ' for 12.5 (this gives 13). The exam mark is weighted unrounded.
        Dim cp1 As Decimal = ((Math.Round(cif, MidpointRounding.AwayFromZero)) * 0.7D)
        Dim cp2 As Decimal = (notaExame * 0.3D)
        ' Worked example: cif 13.5 and exam 12 give 14 × 0.7 = 9.8 plus 3.6, which is 13.4, and
        ' that rounds to 13. A total of exactly x.5, such as 12.5, rounds up to 13.
        Dim media = Math.Round(cp1 + cp2, MidpointRounding.AwayFromZero)
        ' Math.Round has already produced a whole value, so this conversion loses nothing. It only
        ' throws if the result falls outside the Int32 range.
        Return Convert.ToInt32(media)
    End Function

    ''' <summary>
    ''' Uses the same rounding steps as CalculaMedia, but with a 75/25 split. Example: cif 14.5
    ''' rounds to 15, giving 15 × 0.75 = 11.25. With exam 10, that adds 2.5 for a total of 13.75,
    ''' which rounds to 14.
    ''' </summary>
    Public Shared Function CalculaMedia75x25(ByVal cif As Decimal, ByVal notaExame As Decimal) As Integer
        Dim cp1 As Decimal = ((Math.Round(cif, MidpointRounding.AwayFromZero)) * 0.75D)
        Dim cp2 As Decimal = (notaExame * 0.25D)
        Dim media = Math.Round(cp1 + cp2, MidpointRounding.AwayFromZero)
        Return Convert.ToInt32(media)
    End Function

#End Region

End Class
End Namespace
