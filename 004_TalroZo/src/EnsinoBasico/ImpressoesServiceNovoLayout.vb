Namespace EnsinoBasico
    ''' <summary>
    ''' What the enrolment prints (EA017, EB017, EA100, the renewal forms) read of an enrolment.
    ''' </summary>
    Partial Public Class ImpressoesServiceNovoLayout

        ''' <summary>
        ''' The foreign languages of the enrolment by key ("LEI", "LEII", "LEIII"): the subject's name, "" when it has none.
        ''' </summary>
        Public Function DaDadosParaEB017eEB100(pkMatricula As Integer) As Dictionary(Of String, String)
            Return New MatriculaService().GetLinguasEstrangeiras(pkMatricula).ToDictionary(Function(k) k.Key, Function(v) If(v.Value.Disciplina, ""))
        End Function

    End Class
End Namespace
