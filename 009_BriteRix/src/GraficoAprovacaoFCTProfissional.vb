' Counts FCT and PAP grades for one school year in the Profissional database, per class and per
' grade band, and stores the result through ModelPersister under a key made from the type name and
' the year. Load returns the stored model, or calls Refresh and then reads it again. Refresh runs
' one joined query, splits its rows by class label, counts each band's matches and upserts the
' finished model. PorTurma and PorCurriculo then present Dados per class or summed per course, and
' PercentagemFCT/PercentagemPAP turn a row's counts into percentage strings.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL

Public Class GraficoAprovacaoFCTProfissional
    Private Shared cnnProfissional As String = SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString

    Public Property DataGeracao As DateTime
    Public Property AnoLetivo As Integer

    ''' <summary>
    ''' One chart row holding grade-band counts for a class, or for a whole course when built by
    ''' PorCurriculo, which leaves Turma as Nothing.
    ''' </summary>
    Public Class FCTPorCursoTurma
        Public Property Curso As String
        Public Property Turma As String

        ' Dicionario com a designação parcial da nota
        Public Property ContagemDeNotasFCT As Dictionary(Of String, Integer)
        Public Property ContagemDeNotasPAP As Dictionary(Of String, Integer)

        ''' <summary>
        ''' Divides each band's count by the sum of all bands and multiplies by 100, formatted to
        ''' two decimals. For example, counts 3 and 1 give "75.00" and "25.00". VB's / is floating
        ''' division, so there is no integer truncation. A zero total gives "0.00" for every band
        ''' instead of dividing by zero.
        ''' </summary>
        Public Function PercentagemFCT() As Dictionary(Of String, String)
            Dim Total As Integer = ContagemDeNotasFCT.Values.Sum
            Dim Result As New Dictionary(Of String, String)

            For Each Item In ContagemDeNotasFCT
                If Total = 0 Then
                    Result(Item.Key) = 0.ToString("0.00")
                Else
                    Dim P As String = ((Item.Value / Total) * 100.0).ToString("0.00")
                    Result(Item.Key) = P
                End If
            Next

            Return Result

        End Function
        ''' <summary>
        ''' Same calculation as PercentagemFCT, applied to the PAP counts.
        ''' </summary>
        Public Function PercentagemPAP() As Dictionary(Of String, String)
            Dim Total As Integer = ContagemDeNotasPAP.Values.Sum
            Dim Result As New Dictionary(Of String, String)

            For Each Item In ContagemDeNotasPAP
                If Total = 0 Then
                    Result(Item.Key) = 0.ToString("0.00")
                Else
                    Dim P As String = ((Item.Value / Total) * 100.0).ToString("0.00")
                    Result(Item.Key) = P
                End If
            Next

            Return Result

        End Function

    End Class

    ''' <summary>
    ''' Filled by Refresh with one entry per distinct class label returned by the query.
    ''' </summary>
    Public Property Dados As New List(Of FCTPorCursoTurma)
    ''' <summary>
    ''' Private, so new instances are only built inside this class, by Refresh.
    ''' </summary>
    Private Sub New(anoLetivo As Integer)
        Me.AnoLetivo = anoLetivo
    End Sub


    ''' <summary>
    ''' Reads the model stored under GenerateKey(anoLetivo). When nothing is found, it runs Refresh,
    ''' which queries and stores a new model, and then repeats the same lookup.
    ''' </summary>
    Public Shared Function Load(anoLetivo As Integer) As GraficoAprovacaoFCTProfissional

        Dim myModel As GraficoAprovacaoFCTProfissional = _
            ModelPersister.GetModels(Of GraficoAprovacaoFCTProfissional)(GenerateKey(anoLetivo)) _
                .FirstOrDefault _
                .Value

        If myModel Is Nothing Then
            Refresh(anoLetivo)
            myModel = ModelPersister.GetModels(Of GraficoAprovacaoFCTProfissional)(GenerateKey(anoLetivo)) _
                .FirstOrDefault _
                .Value
        End If

        Return myModel
    End Function

    ''' <summary>
    ''' The shared Refresh builds and stores a separate new instance, so this object's Dados and
    ''' DataGeracao stay unchanged; call Load again to see the new figures.
    ''' </summary>
    Public Sub Refresh()
        Refresh(Me.AnoLetivo)

    End Sub

    ''' <summary>
    ''' Produces "&lt;full type name&gt;#&lt;anoLetivo&gt;", so each school year has its own stored
    ''' model.
    ''' </summary>
    Private Shared Function GenerateKey(anoLetivo As Integer) As String
        Return GetType(GraficoAprovacaoFCTProfissional).FullName & "#" & anoLetivo
    End Function


    Public Function PorTurma() As List(Of FCTPorCursoTurma)
        Return (From f In Me.Dados Order By f.Turma).ToList

    End Function
    ''' <summary>
    ''' Builds one row per distinct Curso by adding each band's counts across all of that course's
    ''' classes. A band that is absent so far starts from 0 through Try. For example, two classes
    ''' with 2 and 3 in the same band give 5.
    ''' </summary>
    Public Function PorCurriculo() As List(Of FCTPorCursoTurma)
        Dim result As New List(Of FCTPorCursoTurma)
        For Each nomeCurso In (From x In Me.Dados Select x.Curso Distinct)

            Dim FCTCurso As New FCTPorCursoTurma With {.Curso = nomeCurso}
            Dim contagemFCT As New Dictionary(Of String, Integer)
            Dim contagemPAP As New Dictionary(Of String, Integer)
            For Each linhaCurso In (From x In Me.Dados Where x.Curso = nomeCurso)
                For Each nota In linhaCurso.ContagemDeNotasFCT
                    contagemFCT(nota.Key) = contagemFCT.Try(nota.Key, 0) + nota.Value
                Next
                For Each nota In linhaCurso.ContagemDeNotasPAP
                    contagemPAP(nota.Key) = contagemPAP.Try(nota.Key, 0) + nota.Value
                Next
            Next
            FCTCurso.ContagemDeNotasFCT = contagemFCT
            FCTCurso.ContagemDeNotasPAP = contagemPAP
            result.Add(FCTCurso)
        Next
        Return result

    End Function

    Public Shared Sub Refresh(anoLetivo As Integer)
        Dim model As New GraficoAprovacaoFCTProfissional(anoLetivo)

        ' CONSTRUIR SQL
        Dim prefix As String = SQL.GetBdName([Shared].BdItem.Profissional) & "."

        ' The query returns one row per Habilitacao record of an enrolment whose class belongs to
        ' anoLetivo, with the course name, the Pap and Fct grades, and a class label "(" + (Fk_Ano
        ' - 4) + ") " + designation. For example, Fk_Ano 7 and designation "A" give "(3) A", and a
        ' null designation leaves just "(3) ".
        Dim sqlQuery = "select " & _
                 prefix & Curso.NomeColumn.QualifiedName & "  Curriculo , " & _
                 prefix & Habilitacao.PapColumn.QualifiedName & " Pap , " & _
                 prefix & Habilitacao.FctColumn.QualifiedName & " Fct , " & _
                 " '(' + cast((" & Turma.Columns.Fk_Ano & " - 4 ) as varchar) + ') ' + isnull(" & _
                 prefix & Turma.DesignacaoColumn.QualifiedName & ", '') Turma " & _
                 " from " & Tables.Matricula & _
                 " join " & Tables.LinhaMatricula & " on " & _
                         prefix & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & prefix & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & _
                 " join " & Tables.OfertaTurno & " on " & _
                         prefix & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & prefix & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & _
                 " join " & Tables.OfertaCurricular & " on " & _
                         prefix & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & prefix & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & _
                 " join " & Tables.DistribuicaoCurricular & " on " & _
                         prefix & OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & prefix & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & _
                 " join " & Tables.MatrizCurricular & " on " & _
                         prefix & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & prefix & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & _
                 " join " & Tables.Turma & " on " & _
                         prefix & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & prefix & Turma.Pk_TurmaColumn.QualifiedName & _
                 " join " & Tables.Curso & " on " & _
                         prefix & MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & prefix & Curso.Pk_CursoColumn.QualifiedName & _
                 " join " & Tables.Habilitacao & " on " & _
                         prefix & Habilitacao.Fk_MatriculaColumn.QualifiedName & " = " & prefix & Matricula.Pk_MatriculaColumn.QualifiedName & _
                 " where " & Turma.AnoLectivoColumn.QualifiedName & " = " & anoLetivo

        ' EXECUTAR SQL
        model.DataGeracao = Now
        model.Dados.Clear()

        ' TRANSFORMAR EM DADOS A PUBLICAR

        Using dt = SQL.Q([Shared].BdItem.Profissional, sqlQuery)
            ' Each distinct class label becomes one row. The label is put inside a quoted
            ' DataTable.Select expression, so apostrophes are doubled to keep the expression
            ' valid.
            For Each nomeTurma In dt.Distinct(Of String)("Turma")
                Dim cNotasFCT As New Dictionary(Of String, Integer)
                Dim cNotasPAP As New Dictionary(Of String, Integer)
                Dim row As New FCTPorCursoTurma
                Dim data = dt.Select("Turma like '{0}'".FormatWith(If(nomeTurma, "").Replace("'", "''")))
                ' Course and class names are taken from the first matching row, with "" used when
                ' a value is missing.
                Dim firstLine = (From x In data).FirstOrDefault

                row.Curso = firstLine.Try("Curriculo", "")
                row.Turma = firstLine.Try("Turma", "")
                ' For each grade band, counts the class's rows whose Fct grade, and separately
                ' whose Pap grade, appears in the band's Gama list. The same list is used for
                ' both. A missing grade reads as 0, so it only counts in a band whose Gama
                ' contains 0. For example, Fct grades 12, 15 and 8 against a band of 10 to 20 give
                ' 2.
                For Each classContagemNotas In Helpers.GetClassesNotas()
                    Dim notasConsideradasFCT As List(Of Integer) = classContagemNotas.Gama
                    Dim CFCN As Integer = (From x In data Where notasConsideradasFCT.Contains(x.Try("Fct", 0))).Count
                    Dim CPAP As Integer = (From x In data Where notasConsideradasFCT.Contains(x.Try("Pap", 0))).Count
                    cNotasPAP(classContagemNotas.Descricao) = CPAP
                    cNotasFCT(classContagemNotas.Descricao) = CFCN
                Next
                row.ContagemDeNotasPAP = cNotasPAP
                row.ContagemDeNotasFCT = cNotasFCT
                model.Dados.Add(row)
            Next

            ' The model is stored once, after every class has been processed, with a new Guid and
            ' the year key that Load searches by.
            ModelPersister.UpsertWithKeySuplement(model, Guid.NewGuid, GenerateKey(anoLetivo))
        End Using


    End Sub

End Class
