Imports TalroZo.DALDTOs

Namespace Faltas
    Partial Public Class FaltasHelper

        ''' <summary>
        ''' The absence entries of a vocational marking, one per kind set, all on the day line given, with the kinds'
        ''' codes as ProfessorWebServise.GravaMarcacaoFaltasAlunos writes them (1 injustificada, 2 material,
        ''' 3 disciplinar, 4 justificada, 5 pontualidade).
        ''' </summary>
        Public Shared Function GetDTOFalta(injustificada As Boolean, justificada As Boolean, disciplinar As Boolean, pontualidade As Boolean, material As Boolean,
                                           outra As Boolean, idLinhaMatriculaFalta As Integer) As List(Of DTOAlunoFaltasBase.DTOFalta)
            ' outra is taken and unused: every caller passes False and no kind code is shown for it.
            Dim res As New List(Of DTOAlunoFaltasBase.DTOFalta)
            If injustificada Then res.Add(New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = idLinhaMatriculaFalta, .FK_TipoFalta = 1})
            If material Then res.Add(New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = idLinhaMatriculaFalta, .FK_TipoFalta = 2})
            If disciplinar Then res.Add(New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = idLinhaMatriculaFalta, .FK_TipoFalta = 3})
            If justificada Then res.Add(New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = idLinhaMatriculaFalta, .FK_TipoFalta = 4})
            If pontualidade Then res.Add(New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = idLinhaMatriculaFalta, .FK_TipoFalta = 5})
            Return res
        End Function

        ''' <summary>The absence entries of one lesson time: one per kind recorded (repeats once), on the day line given.</summary>
        Public Shared Function GetDTOFalta(faltas As IEnumerable(Of BriteRix.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado), idLinhaMatriculaFalta As Integer) As List(Of DTOAlunoFaltasBase.DTOFalta)
            Return faltas.Select(Function(f) f.FK_TipoFalta).Where(Function(t) t <> 0).Distinct() _
                         .Select(Function(t) New DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = idLinhaMatriculaFalta, .FK_TipoFalta = t}).ToList()
        End Function

    End Class
End Namespace
