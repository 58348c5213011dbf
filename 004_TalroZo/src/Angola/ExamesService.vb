' Reads and writes exam configuration rows (ExamesAngola) for a curriculum matrix and school year
' through SubSonic queries. Reading a configuration that has no stored rows builds defaults from
' the matrix's curricular distribution and saves them, so the first read also writes. Callers can
' save an edited list, list the matrix's years with abbreviated names, and check whether one
' year's discipline counts as an exam.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic
Imports System.Linq
Imports System.Collections.Generic

Namespace Angola
Public Class ExamesService


    ''' <summary>
    ''' Only when the query returns no rows is GetDefault called, so each later call reads the saved
    ''' rows.
    ''' </summary>
    Public Shared Function GetConfiguracao(idMatrizCurricular As Integer, anoLetivo As Integer) As List(Of ExamesAngola)
        Dim col = DB.Select().From(ExamesAngola.Schema).
                Where(ExamesAngola.Columns.Fk_MatrizCurricular).IsEqualTo(idMatrizCurricular).
                And(ExamesAngola.Columns.AnoLetivo).IsEqualTo(anoLetivo).
                ExecuteAsCollection(Of ExamesAngolaCollection)()

        If Not col.Any Then
            Return GetDefault(idMatrizCurricular, anoLetivo)
        End If

        Return col.ToList
    End Function

    Private Shared Function GetDefault(idMatrizCurricular As Integer, anoLetivo As Integer) As List(Of ExamesAngola)
        Dim dist_col = New DistribuicaoCurricularCollection().Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular, idMatrizCurricular).Load
        Dim matriz = New MatrizCurricular(idMatrizCurricular)
        Dim res As New List(Of ExamesAngola)

        ' Each distribution entry gets its own row, so a year that appears twice gets two rows.
        For Each item In dist_col

            ' Years 69, 71 and 73 get no row; GetAnosMatriz leaves out the same ids.
            If item.Fk_Ano.IsIn(69, 71, 73) Then
                Continue For
            End If

            Dim obj As New ExamesAngola
            obj.Fk_MatrizCurricular = idMatrizCurricular
            obj.AnoLetivo = anoLetivo
            obj.Fk_Ano = item.Fk_Ano
            ' Exame is False only when the matrix's discipline is 20 and the year is 74 or 77. For
            ' example, discipline 20 with year 77 gives False, and discipline 20 with year 75
            ' gives True.
            obj.Exame = Not (matriz.Fk_Disciplina = 20 And item.Fk_Ano.IsIn(74, 77))
            ' Each row is saved as soon as it is built, so a failure partway leaves the earlier
            ' rows stored.
            obj.Save()
            res.Add(obj)
        Next

        Return res
    End Function

    Public Shared Sub SaveConfiguracao(lista As List(Of ExamesAngola))
        ' Saves the items in list order; an empty list saves nothing.
        lista.ForEach(Sub(x) x.Save())
    End Sub


    Public Shared Function GetAnosMatriz(idMatriz As Integer) As Dictionary(Of Integer, String)
        Dim res As New Dictionary(Of Integer, String)
        Dim dist_col = New DistribuicaoCurricularCollection().Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular, idMatriz).Load
        ' Loads the names of the matrix's distinct years with a single IN query.
        Dim list = New NomeAnoEscolarCollection().Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, Comparison.In, (From i In dist_col Select i.Fk_Ano).Distinct.ToList).Load.GetList

        list.ForEach((Sub(x)
                          If x.Pk_NomeAnoEscolar.IsIn(69, 71, 73) Then
                              Exit Sub
                          End If
                          ' The indexer assignment overwrites a repeated key instead of throwing.
                          res(x.Pk_NomeAnoEscolar) = x.NomeAbreviadoParaTurma
                      End Sub))

        Return res
    End Function


    ''' <summary>
    ''' The matrix id is resolved from the discipline, class and level, and idNivel is then matched
    ''' against Fk_Ano.
    ''' </summary>
    Public Shared Function IsDisciplinaDeExame(idDisciplina As Integer, idTurma As Integer, idNivel As Integer, anoLetivo As Integer) As Boolean
        Dim idMatriz = New AvaliacaoPorAluno().GetIdMatriz(idDisciplina, idTurma, idNivel)
        Return IsDisciplinaDeExame(idMatriz, idNivel, anoLetivo)
    End Function

    Public Shared Function IsDisciplinaDeExame(idMatriz As Integer, idNivel As Integer, anoLetivo As Integer) As Boolean
        ' Reads the Exame column for the matrix, year and school year.
        Return DB.Select(ExamesAngola.Columns.Exame).
            From(ExamesAngola.Schema).
            Where(ExamesAngola.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).
                And(ExamesAngola.Columns.Fk_Ano).IsEqualTo(idNivel).
                And(ExamesAngola.Columns.AnoLetivo).IsEqualTo(anoLetivo).
            ExecuteScalar(Of Boolean)()
    End Function


End Class
End Namespace
