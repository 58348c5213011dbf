' Shared lookups that supply report text: a course's training area code and name, a class name,
' and the class director's name. GetAreaFormacao tries three queries in turn, and the first one
' whose first row has both fields filled wins. GetNomeTurma keeps a caller-supplied class name
' only when it starts with the given year text; otherwise it asks TurmaService for the name. All
' three functions return empty strings rather than Nothing when nothing usable is found.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL

Namespace Profissional

Public Class RelatoriosHelper

    ''' <summary>
    ''' The lookups run in this order: the first three characters of CodigoReferenciaUFCD matched in
    ''' the UFCD table, then the first three of cod_me in the same table, then cod_me in
    ''' C_AreaFormacao; only row 0 of each result is examined.
    ''' </summary>
    Public Shared Function GetAreaFormacao(ByVal idCurso As Integer) As Tuple(Of String, String)
        ' obter da tabela UFCD por codigo de área de formação, onde o curso é usado
        Dim dt = SQL.Q([Shared].BdItem.Profissional, "select distinct CodigoArea, Area from C_Curso left join C_Cursos_UFCD_Profissional on left(CodigoReferenciaUFCD, 3) = CodigoArea where pk_curso = @idCurso ", SQL.Parameter(Of Integer)("idCurso", idCurso))
        ' A LEFT JOIN still returns the course row with empty area columns when nothing matches,
        ' so a row count alone is not enough; the blank checks push such cases on to the next
        ' lookup.
        If dt.Rows.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(dt.Rows(0).Try("CodigoArea")) AndAlso Not String.IsNullOrWhiteSpace(dt.Rows(0).Try("Area")) Then
            Return New Tuple(Of String, String)(dt.Rows(0).Try("CodigoArea"), dt.Rows(0).Try("Area"))
        Else
            Dim dt2 = SQL.Q([Shared].BdItem.Profissional, "select distinct CodigoArea, Area from C_Curso left join C_Cursos_UFCD_Profissional on left(cod_me, 3) = CodigoArea where pk_curso = @idCurso", SQL.Parameter(Of Integer)("idCurso", idCurso))
            If dt2.Rows.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(dt2.Rows(0).Try("CodigoArea")) AndAlso Not String.IsNullOrWhiteSpace(dt2.Rows(0).Try("Area")) Then
                Return New Tuple(Of String, String)(dt2.Rows(0).Try("CodigoArea"), dt2.Rows(0).Try("Area"))
            Else
                ' OBTER DA TABELA DE AREA FORMAÇÂO NO CURSO
                Dim dt3 = SQL.Q([Shared].BdItem.Profissional, "select distinct CodigoME, Designacao from C_Curso left join C_AreaFormacao on left(cod_me, 3) = CodigoME where PK_Curso = @idCurso", SQL.Parameter(Of Integer)("idCurso", idCurso))
                If dt3.Rows.Count > 0 AndAlso Not String.IsNullOrWhiteSpace(dt3.Rows(0).Try("CodigoME")) AndAlso Not String.IsNullOrWhiteSpace(dt3.Rows(0).Try("Designacao")) Then
                    Return New Tuple(Of String, String)(dt3.Rows(0).Try("CodigoME"), dt3.Rows(0).Try("Designacao"))
                Else
                    ' Reached when the course does not exist or all three lookups give blank
                    ' values, so callers always receive two strings.
                    Return New Tuple(Of String, String)("", "")
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' With nomeTurmaReport "12A" and nomeAnoDoProfissional "12", "12A" is returned as is; a name
    ''' such as "A", or either argument blank, triggers the DaNomeDaTurma lookup, which receives
    ''' anoCurricular123.
    ''' </summary>
    Public Shared Function GetNomeTurma(idTurma As Integer, nomeTurmaReport As String, nomeAnoDoProfissional As String, anoCurricular123 As Boolean) As String
        ' apanhar nome da turma, pode estar curto
        If Not String.IsNullOrWhiteSpace(nomeTurmaReport) AndAlso Not String.IsNullOrWhiteSpace(nomeAnoDoProfissional) AndAlso nomeTurmaReport.StartsWith(nomeAnoDoProfissional) Then
            Return nomeTurmaReport
        Else
            Return New TurmaService().DaNomeDaTurma(idTurma, anoCurricular123)
        End If
    End Function


    Public Shared Function GetNomeDiretorTurma(idTurma As Integer) As String
        Dim servicoTurma As New TurmaService()
        Dim dbDiretorTurma = servicoTurma.DaDadosDirectorTurma(idTurma)
        If dbDiretorTurma Is Nothing OrElse Not dbDiretorTurma.Any() Then
            Return ""
        Else
            ' When several director records come back, the last one in the sequence supplies the
            ' name.
            Dim nomeDiretorTurma As String = dbDiretorTurma.LastOrDefault().GetNomeReduzidoOuNormal()
            If (nomeDiretorTurma Is Nothing) Then
                Return ""
            Else
                ' A name that is only whitespace also becomes "", so callers never get blank
                ' padding.
                Return If(Not String.IsNullOrWhiteSpace(nomeDiretorTurma), nomeDiretorTurma, "")
            End If
        End If
    End Function

End Class

End Namespace
