' Builds a behaviour report for a set of classes and returns it as exported bytes. Both print
' methods take the same Input and fetch behaviour records through ImpressoesComportamentosAluno
' for the classes, date range, school year and selected grade numbers. They map each record to a
' report row, bind the rows to a Telerik report and export it in Input.Formato. They differ only
' in layout: one carries each record's grade and grade legend, the other leaves them out. Both
' return Nothing when no classes are given or no rows come back.
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Reporting
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB113

Namespace EnsinoBasico.Impressao

    Public Class EB113

        Public Class Input

            Public Property NomeReduzidoRelatorio As String
            Public Property Formato As MilaLia.Core.Shared.DownloadContentType = MilaLia.Core.Shared.DownloadContentType.PDF
            Public Property pksturmas As IEnumerable(Of Integer)
            Public Property dataInicio As Date
            Public Property dataTermo As Date
            Public Property anoLetivo As Integer
            Public Property ComComportamentos As Boolean
            ''' <summary>
            ''' Initialised to an empty list so the Select in both print methods works when no
            ''' grades are chosen; only each Grau's number reaches the query.
            ''' </summary>
            Public Property Graus As New List(Of Grau)
        End Class

        Public Class Grau

            Public Sub New(grau As Integer, descricao As String, idTurma As Integer)
                Me.Grau = grau
                Me.Descricao = descricao
                Me.IdTurma = idTurma
            End Sub

            Public Property Grau As Integer

            Public Property Descricao As String

            Public Property IdTurma As Integer
        End Class

        Public Function PrintComComportamento(ByVal data As Input, Aplicacao As MilaLia.Core.Shared.AppItem) As Byte()
            ' A null or empty class list returns Nothing before any query runs, so callers must
            ' treat Nothing as nothing to print.
            If data.pksturmas Is Nothing OrElse Not data.pksturmas.Any() Then
                Return Nothing
            End If
            Dim tmp As New ImpressoesComportamentosAluno
            Dim pautas = tmp.ImprimirComportamentoAluno_EB113(data.pksturmas.ToList, data.dataInicio, data.dataTermo, data.anoLetivo, data.ComComportamentos, data.Graus.Select(Function(x) x.Grau).ToList(), Aplicacao)
            Dim Linhas As List(Of Relatorios.Alunos.EB113b.Formula) = New List(Of Relatorios.Alunos.EB113b.Formula)
            For Each aluno In pautas.Comportamentos
                ' Turma joins year and class name with a space, e.g. TurmaAno 7 and Turma "A" give
                ' "7 A".
                Linhas.Add(New Relatorios.Alunos.EB113b.Formula() With {.Data = aluno.Data, .Docente = aluno.Docente, .NomeAluno = aluno.Aluno, .NumAluno = aluno.NumProcesso, .TextoComportamento = aluno.TextoComportamento, .Grau = aluno.Grau, .Turma = $"{aluno.TurmaAno} {aluno.Turma}", .LegendaGraus = aluno.LegendaGraus})
            Next

            ' Linhas is never Nothing here, so this only catches an empty result and returns
            ' Nothing instead of an empty document.
            If Linhas Is Nothing OrElse Not Linhas.Any Then Return Nothing

            Dim cons = New Relatorios.Alunos.EB113b.Construtor With {.IDRelatorio = data.NomeReduzidoRelatorio}

            Dim reportBook = New Telerik.Reporting.ReportBook()
            Using Rel = New Relatorios.Alunos.EB113b.Relatorio(cons)
                Rel.SetToReport(Linhas)
                reportBook.AddPage(Rel)
                ' The export runs inside the Using block, before the report is disposed.
                Return reportBook.Export(data.Formato)
            End Using
        End Function

        Public Function PrintSemComportamento(ByVal data As Input, Aplicacao As MilaLia.Core.Shared.AppItem) As Byte()
            If data.pksturmas Is Nothing OrElse Not data.pksturmas.Any() Then
                Return Nothing
            End If
            Dim tmp As New ImpressoesComportamentosAluno
            Dim pautas = tmp.ImprimirComportamentoAluno_EB113(data.pksturmas.ToList, data.dataInicio, data.dataTermo, data.anoLetivo, data.ComComportamentos, data.Graus.Select(Function(x) x.Grau).ToList(), Aplicacao)
            Dim Linhas As List(Of Relatorios.Alunos.EB113.Formula) = New List(Of Relatorios.Alunos.EB113.Formula)
            For Each aluno In pautas.Comportamentos
                Linhas.Add(New Relatorios.Alunos.EB113.Formula() With {.Data = aluno.Data, .Docente = aluno.Docente, .NomeAluno = aluno.Aluno, .NumAluno = aluno.NumProcesso, .TextoComportamento = aluno.TextoComportamento, .Turma = $"{aluno.TurmaAno} {aluno.Turma}"})
            Next

            If Linhas Is Nothing OrElse Not Linhas.Any Then Return Nothing

            Dim reportBook = New Telerik.Reporting.ReportBook()
            ' This layout takes the report ID directly in its constructor rather than through a
            ' Construtor object.
            Using Rel = New Relatorios.Alunos.EB113.Relatorio(data.NomeReduzidoRelatorio)
                Rel.SetToReport(Linhas)
                reportBook.AddPage(Rel)
                Return reportBook.Export(data.Formato)
            End Using
        End Function

    End Class
End Namespace
