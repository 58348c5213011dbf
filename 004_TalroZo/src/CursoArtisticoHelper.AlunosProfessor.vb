' Builds the list of a teacher's students for a school year and supplies lookup data for enrolment
' screens. The main routine first reads the teacher's saved per-discipline student lists. It then
' runs two queries over the same chain of enrolment joins. The first keeps only the
' student/discipline pairs named in those lists, and the second keeps every other pair, so the two
' results split the teacher's enrolments and both are appended to one DTO. The other functions
' stand alone: an instrument list with a placeholder entry, the disciplines of one enrolment, a
' row-to-DTO converter that adds a regime label, and a dictionary of instrument disciplines keyed
' by ID.
Imports ServiceStack
Imports i9.Services

Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.ArtisticoDisciplinasHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports System.Data.SqlClient
Imports InovarDal.SubSonicHelper


Partial Public Class CursoArtisticoHelper

    ''' <summary>
    ''' Returns a DTO whose lAlunosDisciplina holds rows from the listed-students query first,
    ''' followed by rows from the query for all remaining students. FK_Professor is set even when
    ''' both queries return nothing.
    ''' </summary>
    Shared Function DaAlunosProfessorListagem(ByVal anoLetivo As Integer, ByVal fkProfessor As Integer) As DALDTOs.DTOProfessorAlunos

        Dim oUtils As New GLOBAL_.UtilService
        ' Each row holds one discipline and a bracketed, comma-separated text of student IDs. The
        ' NotLike("[]") filter drops rows whose list is exactly empty.
        Dim ProfessorAlunos = DB.Select(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Alunos _
                                        , DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Disciplina) _
                                 .From(DALENSINOBASICO.AlunosDisciplinaProfessor.Schema) _
                                 .Where(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.AnoLetivo).IsEqualTo(anoLetivo) _
                                 .And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Fk_Professor).IsEqualTo(fkProfessor) _
                                 .And(DALENSINOBASICO.AlunosDisciplinaProfessor.Columns.Alunos).NotLike("[]") _
                                 .ExecuteDataSet.Tables(0)
        ' Maps discipline ID to the bare ID list, for example "[12,40]" becomes "12,40". Both
        ' queries splice that text directly into an IN clause. A second saved row with the same
        ' Fk_Disciplina makes Dictionary.Add throw.
        Dim dpk_DisciplinaAlunos As New Dictionary(Of Integer, String)
        Dim dTurmaAlunos As New Dictionary(Of Integer, String)
        Dim oDTOProfessorAlunos As New DALDTOs.DTOProfessorAlunos
        oDTOProfessorAlunos.FK_Professor = fkProfessor

        If ProfessorAlunos.Rows.Count > 0 Then
            For Each r As DataRow In ProfessorAlunos.Rows
                dpk_DisciplinaAlunos.Add(r.Try("Fk_Disciplina", 0), r.Try("Alunos", "").ToString.Replace("[", "").Replace("]", ""))
            Next
        End If

        ' When no saved lists exist, the first query is skipped entirely and the second query runs
        ' without any pair filter, returning all of the teacher's active students.
        If dpk_DisciplinaAlunos.Count > 0 Then
            ' The column aliases (PKAluno, IDSituacao, Disciplina, AnoNaTurmaDaDisciplina, Turma,
            ' NEE, ASE) are the names read back by the mapping loop below. The "aluno." and "ano."
            ' prefixes refer to the aliases added by the hand-written joins that follow.
            Dim Alunos = DB.Select("distinct aluno." & DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." & DALIDENT.IdentAluno.Columns.Nome, "aluno." & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PKAluno", "aluno." & DALIDENT.IdentAluno.Columns.Nascimento & " nascimento", DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacao", DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina", "ano." & DALIDENT.NomeAnoEscolar.Columns.Designacao & " AnoNaTurmaDaDisciplina ", DALENSINOBASICO.Turma.DesignacaoColumn.QualifiedName & " Turma", LinhaMatricula.Columns.Grau, Matricula.Columns.AlunoComNEE & " NEE", Matricula.Columns.EscalaoAse & " ASE") _
                        .From(Matricula.Schema) _
                        .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                        .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                        .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
                        .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                        .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                        .BuildSqlStatement

            ' Appended as text after BuildSqlStatement, using a database.dbo.table name, so the
            ' student table is read from the Ident database and aliased to match the "aluno."
            ' select columns.
            Alunos &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
            Alunos &= DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName

            ' The school-year name table also comes from the Ident database and is linked through
            ' the class's Fk_Ano column.
            Alunos &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
            Alunos &= "Ano." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName


            ' @fkProfessor and @anoLetivo are bound as parameters in SQL.Q below. Only enrolment
            ' lines with situation 1 and TransitaAno 0 are kept.
            Alunos &= " where " & OfertaProfessor.Columns.Fk_Professor & "= @fkProfessor"

            Alunos &= " and " & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & "=1"
            Alunos &= " and " & LinhaMatricula.TransitaAnoColumn.QualifiedName & "=0"
            Alunos &= " and " & Turma.Columns.AnoLectivo & " = @anoLetivo"

            ' Each saved list adds a group of the form "OR (discipline = key and student in
            ' (list))". With lists {3:"12,40", 7:"5"}, the text is " and ( OR (…3…) OR (…7…))", so
            ' a row passes if it matches any group.
            Alunos &= " and ("
            For Each key As KeyValuePair(Of Integer, String) In dpk_DisciplinaAlunos
                Alunos &= " OR (" & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & "=" & key.Key
                Alunos &= " and " & Matricula.Columns.Fk_Aluno & " in (" & key.Value & ")"
                Alunos &= ")"
            Next

            Alunos &= ")"

            ' Removes the leading OR after the opening parenthesis, giving " and ( (…3…) OR
            ' (…7…))". The replacement only works because the text is built exactly as "( OR (".
            Alunos = Alunos.Replace("( OR (", " ( (")

            ' The first parameter is passed on its own and the second inside an array. Both names
            ' must match the placeholders written into the SQL text.
            Dim dImportado = SQL.Q(ConnString.Basico, Alunos, SQL.Parameter(Of Integer)("fkProfessor", fkProfessor),
                                       {SQL.Parameter(Of Integer)("anoLetivo", anoLetivo)})


            If dImportado.Rows.Count > 0 Then
                Dim dHashSituacao = Global.TalroZo.EnsinoBasico.UtilService.HashSituacao(dImportado.Distinct("IDSituacao"))
                For Each r As DataRow In dImportado.Rows
                    Dim oDTOAlunosDisciplina As New DALDTOs.DTOAlunosDisciplina
                    oDTOAlunosDisciplina.AnoNaTurmaDaDisciplina = r.Try("AnoNaTurmaDaDisciplina", "").ToString
                    oDTOAlunosDisciplina.NumeroProcesso = r.Try("NumeroProcesso", 0)
                    oDTOAlunosDisciplina.NOME = r.Try("NOME", "").ToString
                    oDTOAlunosDisciplina.PKAluno = r.Try("PKAluno", 0)
                    oDTOAlunosDisciplina.PK_Turma = r.Try("PK_Turma", 0)
                    oDTOAlunosDisciplina.PK_Disciplina = r.Try("PK_Disciplina", 0)
                    oDTOAlunosDisciplina.Disciplina = r.Try("Disciplina", "").ToString
                    ' The class label is the daAnoGrau result for the class and school year,
                    ' followed by a space and the class designation.
                    oDTOAlunosDisciplina.Turma = daAnoGrau(oDTOAlunosDisciplina.PK_Turma, oDTOAlunosDisciplina.AnoNaTurmaDaDisciplina) & " " & r.Try("Turma", "").ToString

                    Dim grau As String = r.Try("grau", "").ToString
                    oDTOAlunosDisciplina.grau = grau


                    ' Age is computed at the last day of the school year. For anoLetivo 2023,
                    ' CDate parses "31-12-2023". A birth date that IsDate rejects leaves the age
                    ' at 0.
                    Dim sDataNasc = r("Nascimento")
                    Dim Idade As Integer = 0
                    If IsDate(sDataNasc) Then
                        Idade = oUtils.CalculaIdade(CDate(sDataNasc), CDate("31-12-" & anoLetivo))
                    End If
                    oDTOAlunosDisciplina.idade = Idade

                    Dim nee As String = ""
                    ' The NEE flag is shown as "X" when true and as an empty string otherwise,
                    ' including when the value is missing.
                    If r.Try(Of Boolean)("NEE", False) = True Then
                        nee = "X"
                    End If
                    oDTOAlunosDisciplina.nee = nee

                    Dim ase As String = ""
                    ase = r.Try("ASE", "").ToString
                    oDTOAlunosDisciplina.ase = ase

                    ' Stores only the situation's Abreviatura in the DTO.
                    Dim Situacao = dHashSituacao(r.Try("IDSituacao", 0))
                    oDTOAlunosDisciplina.situacao = Situacao.Abreviatura

                    Dim lsAlunosDisciplina As String = ""
                    If dTurmaAlunos.ContainsKey(oDTOAlunosDisciplina.PK_Turma) Then
                        lsAlunosDisciplina = dTurmaAlunos(oDTOAlunosDisciplina.PK_Turma)
                        If Not lsAlunosDisciplina.Contains(oDTOAlunosDisciplina.PK_Disciplina) Then
                            lsAlunosDisciplina &= "," & oDTOAlunosDisciplina.PK_Disciplina
                            dTurmaAlunos(oDTOAlunosDisciplina.PK_Turma) = lsAlunosDisciplina
                        Else
                            dTurmaAlunos.Add(oDTOAlunosDisciplina.PK_Turma, lsAlunosDisciplina)
                        End If

                    End If

                    ' In this first query, a grau of 0 is kept as "0". Only the second query
                    ' replaces it with "--".
                    oDTOProfessorAlunos.lAlunosDisciplina.Add(oDTOAlunosDisciplina)
                Next
            End If
        End If

        ' Uses the same select list, joins and aliases as the first query, so one mapping fits
        ' both. Here the Disciplina and IDSituacao columns swap places, but the mapping reads them
        ' by name.
        Dim lsSQl As String = DB.Select("distinct aluno." & DALIDENT.IdentAluno.Columns.NumeroProcesso, "aluno." & DALIDENT.IdentAluno.Columns.Nome, "aluno." & DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PKAluno", "aluno." & DALIDENT.IdentAluno.Columns.Nascimento & " nascimento", DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina", DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IDSituacao", "ano." & DALIDENT.NomeAnoEscolar.Columns.Designacao & " AnoNaTurmaDaDisciplina ", DALENSINOBASICO.Turma.DesignacaoColumn.QualifiedName & " Turma", LinhaMatricula.Columns.Grau, Matricula.Columns.AlunoComNEE & " NEE", Matricula.Columns.EscalaoAse & " ASE") _
           .From(Matricula.Schema) _
           .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
           .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
           .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
           .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
           .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
           .BuildSqlStatement


        ' Same cross-database joins to the Ident student and school-year tables as in the first
        ' query.
        lsSQl &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & DALIDENT.IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
        lsSQl &= DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName

        lsSQl &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
        lsSQl &= "Ano." & DALIDENT.NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName


        lsSQl &= " where " & OfertaProfessor.Columns.Fk_Professor & "= @fkProfessor"
        lsSQl &= " and " & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & "=1"
        lsSQl &= " and " & LinhaMatricula.TransitaAnoColumn.QualifiedName & "=0"
        lsSQl &= " and " & Turma.Columns.AnoLectivo & " = @anoLetivo"
        ' Without saved lists, no extra filter is added and every active enrolment of the teacher
        ' in the year is returned.
        If dpk_DisciplinaAlunos.Count > 0 Then
            lsSQl &= " and ("
            For Each key As KeyValuePair(Of Integer, String) In dpk_DisciplinaAlunos
                ' Each group is "AND (discipline <> key OR student not in (list))", which is the
                ' negation of the matching group in the first query. Combined with AND, a row
                ' passes only if it matches no saved pair, so the two result sets do not overlap.
                lsSQl &= " AND (" & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & "<>" & key.Key
                lsSQl &= " OR " & Matricula.Columns.Fk_Aluno & "  not in (" & key.Value & ")"
                lsSQl &= ")"
            Next

            lsSQl &= ")"

            ' Same dangling-connector removal as in the first query. The groups here are joined by
            ' AND, so a row passes only if it matches every group.
            lsSQl = lsSQl.Replace("( AND (", " ( (")

        End If


        ' Runs even when the first query found rows, so the DTO ends up with both sets appended in
        ' order.
        Dim dTable As DataTable = SQL.Q(ConnString.Basico, lsSQl, SQL.Parameter(Of Integer)("fkProfessor", fkProfessor),
                                        {SQL.Parameter(Of Integer)("anoLetivo", anoLetivo)})

        If dTable.Rows.Count > 0 Then
            Dim dHashSituacao = Global.TalroZo.EnsinoBasico.UtilService.HashSituacao(dTable.Distinct("IDSituacao"))
            For Each r As DataRow In dTable.Rows
                Dim oDTOAlunosDisciplina As New DALDTOs.DTOAlunosDisciplina
                oDTOAlunosDisciplina.AnoNaTurmaDaDisciplina = r.Try("AnoNaTurmaDaDisciplina", "").ToString
                oDTOAlunosDisciplina.NumeroProcesso = r.Try("NumeroProcesso", 0)
                oDTOAlunosDisciplina.NOME = r.Try("NOME", "").ToString
                oDTOAlunosDisciplina.PKAluno = r.Try("PKAluno", 0)
                oDTOAlunosDisciplina.PK_Turma = r.Try("PK_Turma", 0)
                oDTOAlunosDisciplina.PK_Disciplina = r.Try("PK_Disciplina", 0)
                oDTOAlunosDisciplina.Disciplina = r.Try("Disciplina", "").ToString
                ' Built the same way as in the first loop: the daAnoGrau result, a space, then the
                ' class designation.
                oDTOAlunosDisciplina.Turma = daAnoGrau(oDTOAlunosDisciplina.PK_Turma, oDTOAlunosDisciplina.AnoNaTurmaDaDisciplina) & " " & r.Try("Turma", "").ToString

                Dim grau As String = r.Try("grau", "").ToString
                ' A grau of 0 is shown as "--". CInt reads the raw column, so it needs a numeric,
                ' non-null value.
                If CInt(r("grau")) = 0 Then
                    grau = "--"
                End If

                oDTOAlunosDisciplina.grau = grau


                ' Same end-of-school-year age rule as the first loop, with 0 when no valid birth
                ' date is present.
                Dim sDataNasc = r("Nascimento")
                Dim Idade As Integer = 0
                If IsDate(sDataNasc) Then
                    Idade = oUtils.CalculaIdade(CDate(sDataNasc), CDate("31-12-" & anoLetivo))
                End If
                oDTOAlunosDisciplina.idade = Idade

                Dim nee As String = ""
                If r.Try(Of Boolean)("NEE", False) = True Then
                    nee = "X"
                End If
                oDTOAlunosDisciplina.nee = nee

                Dim ase As String = ""
                ase = r.Try("ASE", "").ToString
                oDTOAlunosDisciplina.ase = ase

                ' The situation map is rebuilt from this result's own IDSituacao values before
                ' lookup.
                Dim Situacao = dHashSituacao(r.Try("IDSituacao", 0))
                oDTOAlunosDisciplina.situacao = Situacao.Abreviatura

                ' Rows are appended after any rows added by the first query.
                oDTOProfessorAlunos.lAlunosDisciplina.Add(oDTOAlunosDisciplina)

            Next

        End If

        Return oDTOProfessorAlunos
    End Function

    ''' <summary>
    ''' Returns all instruments sorted by Descricao, with an unsaved placeholder whose description
    ''' is "&lt;Instrumento&gt;" at index 0. Callers that take the first entry get the placeholder,
    ''' not a real instrument.
    ''' </summary>
    Shared Function daInstrumentosMatricula() As List(Of Instrumento)


        Dim inst As New Instrumento
        inst.Descricao = "<Instrumento>"


        ' The list is sorted before the placeholder is inserted, so the placeholder stays first
        ' whatever its text.
        Dim lst = New InstrumentoCollection().Load().OrderBy(Function(x) x.Descricao).ToList()
        lst.Insert(0, inst)

        Return lst
    End Function


    ''' <summary>
    ''' Lists the disciplines of one enrolment, with their names and grau.
    ''' </summary>
    Shared Function daDisciplinasAlunoMatricula(ByVal fkMatricula As Integer) As DataTable

        ' Keeps only lines with situation 1, TransitaAno 0 and grau greater than 0, so lines with
        ' grau 0 are left out of the result.
        Dim dtDisciplinas = DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina", DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, LinhaMatricula.Columns.Grau) _
                        .From(LinhaMatricula.Schema) _
                          .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                   .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                   .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                   .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                        .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(fkMatricula) _
                       .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
                       .And(LinhaMatricula.Columns.TransitaAno).IsEqualTo(0) _
                       .And(LinhaMatricula.Columns.Grau).IsGreaterThan(0) _
                       .ExecuteDataSet.Tables(0)
        Return dtDisciplinas
    End Function


    ''' <summary>
    ''' Converts rows into DTOs, adding NomeProfessor and a regime label. Unlike the main listing,
    ''' it computes no age, NEE, ASE or situation.
    ''' </summary>
    Private Shared Function TrataAlunos(ByVal alunos As DataTable) As List(Of DALDTOs.DTOAlunosDisciplina)
        Dim lst As List(Of DALDTOs.DTOAlunosDisciplina) = New List(Of DALDTOs.DTOAlunosDisciplina)
        If alunos.Rows.Count > 0 Then
            For Each r As DataRow In alunos.Rows
                Dim item As DALDTOs.DTOAlunosDisciplina = New DALDTOs.DTOAlunosDisciplina

                item.AnoNaTurmaDaDisciplina = r.Try("AnoNaTurmaDaDisciplina", "")
                item.NumeroProcesso = r.Try("NumeroProcesso", 0)
                item.NOME = r.Try("NOME", "")
                item.PKAluno = r.Try("PKAluno", 0)
                item.PK_Turma = r.Try("PK_Turma", 0)
                item.PK_Disciplina = r.Try("PK_Disciplina", 0)
                item.Disciplina = r.Try("Disciplina", "")
                item.Turma = daAnoGrau(item.PK_Turma, item.AnoNaTurmaDaDisciplina) & " " & r.Try("Turma", "")
                ' Here "--" is only the fallback passed to r.Try; a stored grau of 0 is kept as
                ' "0".
                Dim grau As String = r.Try("grau", "--")
                item.grau = grau
                item.NomeProfessor = r.Try("NomeProfessor", "")

                Dim regime As String = ""
                ' Maps Fk_TipoEnsino to a label through the ProfDALEnums.TipoEnsino values. A
                ' value matching none of the four cases leaves regime empty.
                Select Case r.Try("Fk_TipoEnsino", 0)
                    Case ProfDALEnums.TipoEnsino.NA
                        regime = "N/A"
                    Case ProfDALEnums.TipoEnsino.Articulado
                        regime = "Articulado"
                    Case ProfDALEnums.TipoEnsino.Supletivo
                        regime = "Supletivo"
                    Case ProfDALEnums.TipoEnsino.Livre
                        regime = "Livre"
                End Select
                item.regime = regime

                lst.Add(item)
            Next
        End If
        Return lst
    End Function


    ''' <summary>
    ''' Lists the instrument disciplines explicitly in one array, so an instrument missing from the
    ''' array gets no entry in the returned dictionary.
    ''' </summary>
    Public Shared Function DaInstrumentoMISI() As Dictionary(Of Integer, ConfDiscMisi)
        Dim os As ArtisticoDisciplinasHelper.Disciplina() = {Inst_Acordeao, Inst_Alaude, Inst_Bandolim, Inst_Bateria, Inst_Clarinete, Inst_Clavicordio,
            Inst_Contrabaixo, Inst_Cravo, Inst_Fagote, Inst_FlautaBisel, Inst_Flauta, Inst_GuitarraClassica, Inst_GuitarraPortuguesa, Inst_Harpa, Inst_Oboe,
            Inst_Orgao, Inst_Percussao, Inst_Piano, Inst_Saxofone, Inst_Trombone, Inst_Trompa, Inst_Trompete, Inst_Tuba, Inst_ViolaDaGamba, Inst_Violeta,
            Inst_Violino, Inst_Violoncelo}

        ' Keys by each discipline's ID and converts its value with DisciplinaArtisticoToMisi. Two
        ' disciplines with the same ID would make ToDictionary throw.
        Return os.ToDictionary(Function(x) x.ID, Function(z) DisciplinaArtisticoToMisi(z))
    End Function

End Class
