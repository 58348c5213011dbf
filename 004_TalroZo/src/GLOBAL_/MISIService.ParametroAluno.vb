Imports InovarDal.DALENSINOBASICO

Namespace GLOBAL_
Partial Public Class MISIService

    ''' <summary>
    ''' The MISI parameter of a class's MISI subject (DisciplinaTurmaMISI) for one student: the MEGA parameter of the
    ''' student's enrolment line in that subject when it has one (the selector of the MISI code when several), else
    ''' the class's parameter given.
    ''' </summary>
    Public Function DaParametroDisciplinaTurmaMISIAluno(idMatricula As Integer, pkDisciplinaTurmaMISI As Integer, codigoMisi As Integer, parametroTurma As String) As String
        Dim discMISI As New DisciplinaTurmaMISI(pkDisciplinaTurmaMISI)
        If discMISI.IsNew Then Return parametroTurma
        Dim matriz As New MatrizCurricular(discMISI.Fk_MatrizCurricular)
        Dim idLinha = New EnsinoBasico.MatriculaService().DaIDLinhaMatriculaAlunoPelaMatriculaDisciplina(idMatricula, matriz.Fk_Disciplina, matriz.Fk_GrupoOpcaoDisciplinar)
        If idLinha = 0 Then Return parametroTurma
        ' the student's own parameter is the enrolment line's MEGA parameter (ParametroMega), as the secondary maps read it (LinhaMatricula_N_V)
        Dim params = InovarDal.DataAcessFactorys.ParametroMegaFactory.GetListaParametros(MilaLia.Core.Shared.AppItem.LinhaMatricula_N_V, New List(Of Integer) From {idLinha}).
            Where(Function(p) Not String.IsNullOrWhiteSpace(p.Parametro)).ToList()
        Dim param = If(params.FirstOrDefault(Function(p) p.Selector = codigoMisi), params.FirstOrDefault())
        Return If(param Is Nothing, parametroTurma, param.Parametro)
    End Function

End Class
End Namespace
