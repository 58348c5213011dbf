' Fetches enrollment data for a set of enrollment line keys with one SQL query and maps each row
' onto DTOInfoMatriculaLinhaMatricula.
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Namespace Profissional
Public Class MatriculaService

    Public Shared Function GetDadosMatriculaByIdLinhaMatricula(idsLM As List(Of Integer)) As List(Of DTOInfoMatriculaLinhaMatricula)
        ' An empty key list returns an empty result without touching the database, so the IN
        ' clause is never built empty.
        If idsLM.Any = False Then Return New List(Of DTOInfoMatriculaLinhaMatricula)

        ' Keys are inlined into the IN clause by ToCsv, and column aliases are spelled as the DTO
        ' property names.
        Dim sql = $"select PK_Matricula IdMatricula, PK_LinhaMatricula IdLinhaMatricula, DataMatricula, DataSituacao, FK_SituacaoMatricula IdSituacaoMatricula, FK_Turma IdTurma, PK_OfertaTurno IdOfertaTurno
from M_LinhaMatricula
join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno
join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular
join M_Matricula on FK_Matricula = PK_Matricula
where PK_LinhaMatricula in ({idsLM.ToCsv})"

        Return MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.MilaLia, sql, MilaLia.Core.SQL.EmptyParam).ToTypedList(Of DTOInfoMatriculaLinhaMatricula)

    End Function
    ''' <summary>
    ''' The nullable dates stay null when the enrollment has none; GetSituacaoAluno checks HasValue
    ''' before comparing them with the lesson date.
    ''' </summary>
    Public Class DTOInfoMatriculaLinhaMatricula
        Public Property DataMatricula As Date?
        Public Property IdSituacaoMatricula As Integer
        Public Property DataSituacao As Date?
        Public Property IdLinhaMatricula As Integer
        Public Property IdMatricula As Integer
        Public Property IdTurma As Integer
        Public Property IdOfertaTurno As Integer
    End Class


End Class
End Namespace
