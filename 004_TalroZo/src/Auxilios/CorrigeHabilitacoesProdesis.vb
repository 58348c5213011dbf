' Moves secondary qualifications imported under old course codes to official courses and corrects
' each grade's discipline type for the new course. Run reads the candidate rows from the Ident
' database, maps codes to courses through DaCursoOficioPeloCodigo and asks
' DaTipoCorrectoDaDisciplinaCurso for each grade's type. It gathers the changes into two SQL
' batches that run at the end, qualifications before grades.
Imports InovarDal
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Auxilios
Public Class CorrigeHabilitacoesProdesis

    Public Sub Run()
        ' Only the select and the join are built here; the filters are appended as plain text
        ' afterwards.
        Dim sSql As String = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario,
                                                 DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo,
                                DALIDENT.HabilitacoesSecundarioNota.Columns.Pk_HabilitacoesSecundarioNotas,
                                                DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina,
                                                DALIDENT.HabilitacoesSecundarioNota.Columns.NomeDisciplina,
                                                DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar,
                                                DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina).From(DALIDENT.HabilitacoesSecundario.Schema) _
                                                .InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                                                .BuildSqlStatement()

        ' Keeps rows for the listed course codes, created by the secondary importer after a fixed
        ' cut-off, whose discipline name equals the discipline id as text, for example name '57'
        ' with id 57.
        sSql &= "WHERE " & DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo & " IN (201, 202, 203, 204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 278, 279, 280, 281) " _
                & "AND " & DALIDENT.HabilitacoesSecundarioNota.Columns.NomeDisciplina & " = CAST(" & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina & " AS VARCHAR) " _
                & "AND " & DALIDENT.HabilitacoesSecundarioNota.CreatedByColumn.QualifiedName & " = 'Importador Secundario' " _
                & "AND " & DALIDENT.HabilitacoesSecundarioNota.CreatedOnColumn.QualifiedName & " > '" & "20130718" & "'"
        Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, sSql, SQL.EmptyParam)

        ' One entry per qualification; lCursos holds the old codes to be mapped.
        Dim lHabil As List(Of Integer) = dt.Distinct(DALIDENT.HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario)
        Dim lCursos As List(Of Integer) = dt.Distinct(DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo).ToList

        ' Only courses that are flagged as official and whose internal code is in the list come
        ' back.
        Dim lCursosNovosId As List(Of DALENSINOBASICO.Curso) = DaCursoOficioPeloCodigo(lCursos)

        Dim sqlH As String = ""
        Dim sqlN As String = ""

        For Each idHAbil As Integer In lHabil

            Dim rwsHabilit As DataRow() = dt.Select(DALIDENT.HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario & " = " & idHAbil)

            If rwsHabilit.Length = 0 Then Continue For

            ' All rows of one qualification share its course, so the first row gives the code.
            Dim codCurso As Integer = DataRows.Try(Of Integer)(rwsHabilit(0), DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo, 0)

            ' If several official courses share the code, Find takes the first; with none, the
            ' qualification and its grades are skipped.
            Dim novoCurso As DALENSINOBASICO.Curso = lCursosNovosId.Find(Function(x) x.Codigo_Interno = codCurso)

            If novoCurso Is Nothing Then Continue For

            ' Statements are joined with semicolons and run as one batch; the values are integers,
            ' so no quoting is needed.
            sqlH &= "UPDATE " & DALIDENT.Tables.HabilitacoesSecundario &
                " SET " & DALIDENT.HabilitacoesSecundario.Columns.Fk_Curriculo &
                " = " & novoCurso.Pk_Curso & ", " &
               DALIDENT.HabilitacoesSecundario.Columns.ModifiedBy &
                " = '" & "Auxilio Correção de Habilitação Prodesis" & "' " &
                "WHERE " & DALIDENT.HabilitacoesSecundario.Columns.Pk_HabilitacoesSecundario & " = " & idHAbil & "; "

            For Each rwNota As DataRow In rwsHabilit
                Dim idNota As Integer = DataRows.Try(Of Integer)(rwNota, DALIDENT.HabilitacoesSecundarioNota.Columns.Pk_HabilitacoesSecundarioNotas, 0)
                Dim idDisciplina As Integer = DataRows.Try(Of Integer)(rwNota, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, 0)
                Dim idGrupo As Integer = DataRows.Try(Of Integer)(rwNota, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim idTipoDisciplina As Integer = DataRows.Try(Of Integer)(rwNota, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina, 0)

                ' The type is looked up for the new course, not for the old code.
                Dim idTipoCorrecto As Integer = DaTipoCorrectoDaDisciplinaCurso(novoCurso.Pk_Curso, idDisciplina, idGrupo)

                ' A lookup with no matrix row returns 0, so a grade of type 3 with no match is set
                ' to 0; a grade already at 0 is left alone.
                If idTipoCorrecto <> idTipoDisciplina Then
                    sqlN &= "UPDATE " & DALIDENT.Tables.HabilitacoesSecundarioNota &
                           " SET " & DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina &
                           " = " & idTipoCorrecto & ", " &
                           DALIDENT.HabilitacoesSecundarioNota.Columns.ModifiedBy &
                           " = '" & "Auxilio Correção de Habilitação Prodesis" & "' " &
                            "WHERE " & DALIDENT.HabilitacoesSecundarioNota.Columns.Pk_HabilitacoesSecundarioNotas &
                            " = " & idNota & "; "
                End If
            Next

        Next

        ' Each batch runs only if it holds statements, and qualifications are updated before
        ' grades.
        If sqlH <> "" Then SQL.x(ConnString.SubsonicProviderHelpers.Ident, sqlH, SQL.EmptyParam)
        If sqlN <> "" Then SQL.x(ConnString.SubsonicProviderHelpers.Ident, sqlN, SQL.EmptyParam)

    End Sub

    ''' <summary>
    ''' Matches the old codes against Codigo_Interno and leaves out courses whose CursoOficial is 0.
    ''' </summary>
    Private Function DaCursoOficioPeloCodigo(ByVal codigo As List(Of Integer)) As List(Of DALENSINOBASICO.Curso)
        Return DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Curso.Schema) _
               .Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).In(codigo) _
               .And(DALENSINOBASICO.Curso.Columns.CursoOficial).IsNotEqualTo(0) _
               .ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)().ToList

    End Function

    ''' <summary>
    ''' Reads the discipline type mapped through the curriculum matrix for the given course,
    ''' discipline and option group.
    ''' </summary>
    Private Function DaTipoCorrectoDaDisciplinaCurso(idCurso As Integer, idDisc As Integer, idGrupo As Integer) As Integer

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina) _
                               .From(DALENSINOBASICO.MatrizCurricular.Schema) _
                               .InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                               .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso) _
                               .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisc) _
                               .And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo) _
                               .ExecuteDataSet().Tables(0)

        ' Returns 0 when there is no match or the value is null; with several matches, the first
        ' row's type is used.
        If dt.Rows.Count = 0 Then Return 0
        Return DataRows.Try(Of Integer)(dt.Rows(0), DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

    End Function


End Class
End Namespace
