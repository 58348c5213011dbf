' Extends MatriculaService with lookups for guardian records and for a short enrolment-situation
' code, a set of small data-holder classes, and a routine that rewrites the level and year of
' enrolments in classes whose year id is 39, 40 or 41. That routine reads the enrolments with
' their class, optionally loads birth dates, and works out a new year id for each row, either from
' age or by copying the class year. It updates each row on its own, collects the rows that
' succeeded, and writes them as JSON to a permanent log. GetIdAnoPelaIdade turns an age into a
' year id.
#Region "Imports"

Imports i9.SubSonic
Imports Ionic.Zip
Imports TalroZo.BibliotecaEscolarService
Imports TalroZo.AlunoService
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataAcessFactorys
Imports TalroZo.GLOBAL_
Imports i9.Services.CredentialManager
Imports Telerik.Reporting
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text
Imports ServiceStack

#End Region

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>
        ''' Selects every column of the guardian table and appends a WHERE … IN clause built from
        ''' pkEncEdu by UtilService.BuildIN. The query runs against the Ident database, and the rows
        ''' are mapped by column name onto DTOEncEducacao.
        ''' </summary>
        Public Function DaDadosEncarregadoEducacao(ByVal pkEncEdu As List(Of Integer)) As List(Of TalroZo.DALDTOs.DTOEncEducacao)
            Dim sql = DALIDENT.DB.Select().From(DALIDENT.EncarregadoEducacao.Schema).BuildSqlStatement
            sql &= " Where " & DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao & " in " & UtilService.BuildIN(Of Integer)(pkEncEdu, "")
            Dim dt = MilaLia.Core.SQL.Q([Shared].BdItem.Ident, sql, MilaLia.Core.SQL.EmptyParam)

            ' The query helper can hand back Nothing, so callers get an empty list instead of a
            ' null reference.
            If dt Is Nothing Then
                Return New List(Of TalroZo.DALDTOs.DTOEncEducacao)
            End If

            Return dt.ToTypedList(Of TalroZo.DALDTOs.DTOEncEducacao)()
        End Function

        ''' <summary>
        ''' Loads the enrolment line by id. Situations 1, 6 and 8 give an empty string, and any
        ''' other situation gives the Abreviatura of its SituacaoMatricula record.
        ''' </summary>
        Public Shared Function GetSituacaoParaSinteses(ByVal idLM As Integer) As String
            Dim lm As New LinhaMatricula(idLM)

            If lm.Fk_SituacaoMatricula.IsIn({1, 6, 8}) Then
                Return ""
            Else
                Return (New DALMISI.SituacaoMatricula(lm.Fk_SituacaoMatricula)).Abreviatura
            End If
        End Function

        Class MatriculaNEE_AE
            Property pk_matricula As Integer
            Property numeroprocesso As Integer
            Property nome As String
            Property NomeAbreviadoParaTurma As String
            Property designacao As String
            Property alunocomnee As Boolean
            Property admitidoexamecasosespeciais As Boolean
        End Class

        Private Class SituacaoHelper
            Property Fk_Aluno As Integer
            Property Fk_SituacaoDaMatricula As Integer
            Property DataMatricula As Date
            Property DataSituacaoDaMatricula As Date
        End Class

        Private Class PercentagemFaltasHelper
            Property Fk_Aluno As Integer
            Property FK_MatrizCurricular As Integer
            Property Pk_OfertaCurricular As Integer
            Property Fk_Matricula As Integer
            Property NumFaltas As Integer
        End Class

        Private Class AverageAndNonPositive
            Property IdMatrizCurricular As Integer
            Property Positiva As Boolean
            Property Nota As String
        End Class

        Class DTONotaProjectoPAF
            Private _Nota As Double
            Private _Projecto As String
            Private _Data As Date

            Property Nota() As Double
                Get
                    Return _Nota
                End Get
                Set(ByVal value As Double)
                    _Nota = value
                End Set
            End Property

            Property Projecto() As String
                Get
                    Return _Projecto
                End Get
                Set(ByVal value As String)
                    _Projecto = value
                End Set
            End Property

            Property Data() As Date
                Get
                    Return _Data
                End Get
                Set(ByVal value As Date)
                    _Data = value
                End Set
            End Property
        End Class

        Class MatriculadoDisciplina
            Public Property DisciplinaId As Integer
            Public Property GrupoOpcaoDisciplinarId As Integer
            Public Property Matricular As Boolean
        End Class

        Class AlunoPossivelNoSumario
            Public Property SumarioId As Integer
            Public Property AlunoId As Integer
            Public Property Processo As Integer
            Public Property Nome As String
        End Class

        Class LinguaEstrangeira
            Public Property DisciplinaId As Integer
            Public Property Disciplina As String
        End Class

        Class MatriculaAlunoCurso
            Public Property fkMatricula As Integer
            Public Property fkAluno As Integer
            Public Property fkCurso As Integer
        End Class

        Class MatriculaAlunoCursoTurma
            Inherits MatriculaAlunoCurso

            Public Property fkSituacao As Integer
            Public Property fkTurma As Integer
            Public Property AnoLectivo As Integer
            Public Property fkAno As Integer
            Public Property fkNivelEnsino As Integer

            Public Property NomeCurso As String
            Public Property NomeTurma As String

            Public Property DataMatricula As Date
            Public Property DataSituacao As Date?

            ''' <summary>
            ''' Prefers the situation date when one is set and otherwise falls back to the enrolment
            ''' date, so a row with DataSituacao = Nothing reports DataMatricula.
            ''' </summary>
            Public ReadOnly Property UltimaDataMatricula As Date
                Get
                    Return If(DataSituacao.HasValue, DataSituacao.Value, DataMatricula)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Rows are updated one by one with no shared transaction. A row that throws is left out of
        ''' the success list, and the loop carries on with the next row. The result is not valid
        ''' only when the final logging step fails.
        ''' </summary>
        Public Shared Function AlteraNiveisEAnosNasMatriculasCreche(ByVal anoLectivo As Integer, ByVal calcularAnoPelaIdade As Boolean, ByVal user As String, ByVal ip As String) As ValidationResult
            Dim sqlAnos = DB.Select("Distinct " & Turma.Columns.Fk_Ano & " IdAnoTurma",
            Matricula.Columns.Pk_Matricula & " IdMatricula",
            Matricula.Columns.Fk_Aluno & " IdAluno",
            Matricula.Columns.Fk_Nivel & " IdNivelAluno",
            Matricula.Columns.Fk_AnoNaTurma & " IdAnoAluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(39, 40, 41)

            ' The column aliases in sqlAnos (IdAnoTurma, IdMatricula, IdAluno, IdNivelAluno,
            ' IdAnoAluno) must match the helper's property names for the typed mapping to fill
            ' them.
            Dim dtMatriculas As List(Of AlterarAnosCrecheHelper) = sqlAnos.ExecuteTypedList(Of AlterarAnosCrecheHelper)()
            ' A student can appear on several rows, so the ids are made distinct before birth
            ' dates are fetched in a single call.
            Dim lstDIstinctAlunos As List(Of Integer) = (From m In dtMatriculas Select m.IdAluno).Distinct.ToList
            Dim UTIL As New UtilService

            Dim datasNascimento As New Dictionary(Of Integer, Date)
            ' Birth dates are only needed for the age-based mode, so in the other mode the
            ' dictionary stays empty.
            If calcularAnoPelaIdade Then
                'Buscar Datas Nascimento A(s) Instituição(ões) a que aluno pertence
                datasNascimento = (New AlunoService).GetVariasDatasNascimento(lstDIstinctAlunos)
            End If

            ' The timestamp and modifier are built once, so every row updated in this run shares
            ' the same ModifiedOn and ModifiedBy values.
            Dim novaData = Now().ToString("yyyyMMdd HH:mm:ss.fff")
            Dim Modifier = UtilService.BuildBySubSonic(user, ip, 50)

            Dim lstSuccess = New List(Of AlterarAnosCrecheHelper)

            For Each matriculaCreche In dtMatriculas
                Try
                    ' By default the new level and year equal the class's own year id. The
                    ' age-based branch can replace this value.
                    Dim newAnoLectivo = matriculaCreche.IdAnoTurma
                    If (calcularAnoPelaIdade) Then
                        ' A student missing from the dictionary gets the default Date as the
                        ' fallback, and the next check skips that student.
                        Dim dataNascimento = Dictionaries.Try(datasNascimento, matriculaCreche.IdAluno, CDate(Nothing))
                        'se não existir data nascimento para a escola onde está o aluno passamos a frente(escola não é deste aluno) - isto normalmente representa um eliminado
                        If dataNascimento = Nothing Then
                            Continue For
                        End If
                        ' The result is clamped into the three values: 0 or less gives 39, exactly
                        ' 1 gives 40, and anything else gives 41. A result of 3 therefore still
                        ' gives 41, unlike GetIdAnoPelaIdade(3), which returns 1.
                        Dim newIdAno = UTIL.CalculaIdade(dataNascimento, 31, anoLectivo, matriculaCreche.IdAnoTurma)
                        If newIdAno <= 0 Then
                            newAnoLectivo = 39
                        ElseIf newIdAno = 1 Then
                            newAnoLectivo = 40
                        Else
                            newAnoLectivo = 41
                        End If
                    Else
                        ' Without age calculation, a row is skipped when both its level and its
                        ' year already equal the class year. Otherwise both columns are set to the
                        ' class year.
                        If matriculaCreche.IdNivelAluno = matriculaCreche.IdAnoTurma AndAlso matriculaCreche.IdAnoAluno = matriculaCreche.IdAnoTurma Then
                            Continue For
                        End If
                    End If

                    ' Fk_Nivel and Fk_AnoNaTurma always receive the same value. The update is
                    ' keyed on the enrolment's primary key, so it touches one row.
                    DB.Update(Of Matricula).Set(Matricula.Columns.Fk_Nivel).EqualTo(newAnoLectivo).Set(Matricula.Columns.Fk_AnoNaTurma).EqualTo(newAnoLectivo).Set(Matricula.Columns.ModifiedBy).EqualTo(Modifier).Set(Matricula.Columns.ModifiedOn).EqualTo(novaData).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(matriculaCreche.IdMatricula).Execute()
                    ' Storing the new value on the helper lets the logged JSON show the old level
                    ' and year next to the new one for each updated row.
                    matriculaCreche.IdNovoAnoAluno = newAnoLectivo
                    lstSuccess.Add(matriculaCreche)
                Catch ex As Exception

                End Try
            Next

            ' Serialisation and saving share one Try. If either throws, the exception text is
            ' logged under the same log id instead.
            Try
                Dim json = lstSuccess.ToJson
                LogPermanenteFactory.Save(Modifier, json, "858513CD-4AA0-4A2A-B260-1A072CF84CD7") ' LOG 'ALTERAÇÕES EM MATRÍCULAS COM AUTOMATISMOS'
            Catch ex As Exception
                LogPermanenteFactory.Save(Modifier, ex.ToString, "858513CD-4AA0-4A2A-B260-1A072CF84CD7") ' LOG 'ALTERAÇÕES EM MATRÍCULAS COM AUTOMATISMOS'
                ' Updates already executed are not undone here. The caller only receives a
                ' not-valid result with an empty message.
                Return ValidationResult.NotValidResult("")
            End Try


            ' Also returned when some rows threw during the update loop, since those failures are
            ' not reported.
            Return ValidationResult.ValidResult
        End Function

        Partial Private Class AlterarAnosCrecheHelper
            Property IdAluno As Integer
            Property IdAnoTurma As Integer
        End Class

        ''' <summary>
        ''' Retorna o ano associado a idade do aluno
        ''' </summary>
        ''' <param name="dataNascimento">Data de Nascimento</param>
        ''' <param name="anoLetivo">Ano Lectivo a que se refere a data de nascimento</param>
        Public Shared Function GetIdAnoPelaIdade(ByVal dataNascimento As Date, ByVal anoLetivo As Integer) As Integer
            ' Age is measured on 31 December of anoLetivo and then mapped by the integer overload.
            ' An age of 2 on that day gives 41.
            Dim UTIL As New UtilService
            Dim idade = UTIL.CalculaIdade(dataNascimento, New Date(anoLetivo, 12, 31))

            Return GetIdAnoPelaIdade(idade)
        End Function

        Public Shared Function GetMatriculasAlunos(idsAluno As List(Of Integer), idTurma As Integer, anoLectivo As Integer) As Dictionary(Of Integer, Integer)
            ' Student ids, class id and year are concatenated directly into the SQL text against
            ' the EnsinoBasico database. Rows are ordered by situation descending, and the
            ' dictionary is built from the Pk_Matricula and Fk_Aluno columns.
            Return SQL.Q([Shared].BdItem.EnsinoBasico, "select distinct Fk_Aluno, Pk_Matricula, FK_SituacaoDaMatricula from M_Matricula inner join M_Turma on M_Matricula.Fk_Turma = M_Turma.Pk_Turma where Fk_Aluno IN (" & String.Join(", ", idsAluno) & ") and Pk_Turma = " & idTurma & " and AnoLectivo = " & anoLectivo & " order by FK_SituacaoDaMatricula desc", SQL.EmptyParam).ToDictionary(Of Integer, Integer)("Pk_Matricula", "Fk_Aluno")
        End Function

        ''' <summary>
        ''' Retorna o ano associado a idade do aluno
        ''' </summary>
        ''' <param name="idade">Idade</param>
        Public Shared Function GetIdAnoPelaIdade(ByVal idade As Integer) As Integer
            ' Ages 0, 1 and 2 map to 39, 40 and 41, and ages 3 to 6 map to 1 to 4. For example,
            ' age 5 returns 3.
            Select Case idade
                Case 0
                    Return 39
                Case 1
                    Return 40
                Case 2
                    Return 41
                Case 3
                    Return 1
                Case 4
                    Return 2
                Case 5
                    Return 3
                Case 6
                    Return 4
                ' Every age above 6 returns the same year id as age 6.
                Case Is > 6
                    Return 4
                ' Only negative ages reach this branch, and 0 is returned for them.
                Case Else
                    Return 0
            End Select
        End Function
    End Class
End Namespace
