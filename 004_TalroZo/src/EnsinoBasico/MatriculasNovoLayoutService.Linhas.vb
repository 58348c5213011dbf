Namespace EnsinoBasico
Partial Public Class MatriculasNovoLayoutService

    ''' <summary>
    ''' The key of the curricular offer's shift with that number; 0 when the offer has no such shift.
    ''' </summary>
    Public Function DaFKOfertaTurno(pkOfertaCurricular As Integer, numeroTurno As Integer) As Integer
        Return New InovarProfij.TurmasService().DaFKOfertaTurno(pkOfertaCurricular, numeroTurno, False)
    End Function

    ''' <summary>
    ''' Gives the enrolment the situation and its date (no date when dataSituacao is not a date). An
    ''' unknown enrolment changes nothing.
    ''' </summary>
    Public Sub ColocaSituacaoMatriculaAluno(pkMatricula As Integer, idSituacao As Integer, dataSituacao As String)
        Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        If matricula.IsNew Then Return
        matricula.Fk_SituacaoDaMatricula = idSituacao
        If IsDate(dataSituacao) Then
            matricula.DataSituacaoDaMatricula = CDate(dataSituacao).Date
        Else
            matricula.DataSituacaoDaMatriculaHasValue = False
        End If
        matricula.Save()
    End Sub

End Class
End Namespace
