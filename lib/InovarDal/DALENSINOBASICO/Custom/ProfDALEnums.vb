Namespace DALENSINOBASICO
''' <summary>The stored codes that the artistic-course enrolments (Matricula.FK_TipoEnsino) use.</summary>
Public Class ProfDALEnums

    ''' <summary>How a student attends the artistic course: the regime printed beside each enrolment.</summary>
    Public Enum TipoEnsino
        NA = 0
        Articulado = 1
        Supletivo = 2
        Livre = 3
    End Enum

End Class
End Namespace
