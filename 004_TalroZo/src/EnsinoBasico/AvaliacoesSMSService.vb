' Builds, for each enrolment id, a map from subject label to that subject's grade in one period.
' The single-id function delegates to the batch function and picks its own entry. The batch
' function removes duplicate ids, queries them in chunks, joins each enrolment line through shift
' offer, curricular offer and matrix to its subject, and gathers the rows into one dictionary
' keyed by enrolment id.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Public Class AvaliacoesSMSService


#Region "ENSINO BÁSICO"


#Region "Avaliações"

    Public Function DaAvaliacoesAlunoPorPeriodo(idMatricula As Integer, periodo As Integer) As Dictionary(Of String, String)
        ' An id with no rows gives a fresh empty dictionary; nothing is added to the batch result.
        Return DaAvaliacoesAlunosPorPeriodo({idMatricula}, periodo).Try(idMatricula, New Dictionary(Of String, String))
    End Function

    Public Function DaAvaliacoesAlunosPorPeriodo(ByVal idsMatriculas As IEnumerable(Of Integer), periodo As Integer) As Dictionary(Of Integer, Dictionary(Of String, String))
        ' Returns an empty result when no id is above zero or the period fails Between(1, 3);
        ' other ids in a valid list are still queried.
        If Not idsMatriculas.HasItems(Function(x) x > 0) OrElse Not periodo.Between(1, 3) Then Return New Dictionary(Of Integer, Dictionary(Of String, String))

        Dim utilService As New GLOBAL_.UtilService

        Dim dictionary As New Dictionary(Of Integer, Dictionary(Of String, String))

        ' Chunks of at most 2000 distinct ids keep each IN list bounded; each chunk's rows merge
        ' into the same dictionary.
        For Each sublist As List(Of Integer) In utilService.GetSplittedList(idsMatriculas.Distinct(), 2000)
            ' Each grade column gets an alias, Nota1P to Nota3P, so the period number can select
            ' one by name below.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula,
                                        DALENSINOBASICO.Disciplina.Columns.Sigla,
                                        DALENSINOBASICO.Disciplina.Columns.NomeReduzido,
                                        DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                        DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & " Nota1P",
                                        DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & " Nota2P",
                                        DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & " Nota3P"
                                        ).From(DALENSINOBASICO.LinhaMatricula.Schema) _
                                        .InnerJoin(DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                        .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                        .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                        .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                        .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                        .Where(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula).In(CType(sublist, IEnumerable)) _
                                        .ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                Dim idMatricula As Integer = row.Try(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula, 0)

                Dim sigla As String = row.Try(DALENSINOBASICO.Disciplina.Columns.Sigla, "")
                Dim nomeReduzido As String = row.Try(DALENSINOBASICO.Disciplina.Columns.NomeReduzido, "")
                Dim nomeExtenso As String = row.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
                ' For period 2 this reads the "Nota2P" column.
                Dim nota As String = row.Try("Nota{0}P".FormatWith(periodo), "")

                ' The label is the abbreviation, else the short name, else the full name. Blank
                ' abbreviation and short name give the full name.
                Dim disciplina As String = sigla
                If sigla = "" Then disciplina = nomeReduzido
                If nomeReduzido = "" AndAlso disciplina = "" Then disciplina = nomeExtenso


                ' Two rows with the same label for one enrolment keep the later grade; writing
                ' back stores newly created inner dictionaries.
                Dim dictTmp As Dictionary(Of String, String) = dictionary.Try(idMatricula, New Dictionary(Of String, String))

                dictTmp(disciplina) = nota

                dictionary(idMatricula) = dictTmp
            Next
        Next

        Return dictionary
    End Function
#End Region


#End Region


End Class
End Namespace
