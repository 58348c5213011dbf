Namespace EnsinoBasico
    ''' <summary>
    ''' The operations whose audit text (UtilService.BuildBySubSonic) names what was done. A class of typed values
    ''' rather than an Enum, so that no Integer (the audit text's length) converts to it.
    ''' </summary>
    Public NotInheritable Class TipoLog
        ' The one value callers use (RenovacaoMatriculaProVoc), in their order; no file gives a value.
        Public Shared ReadOnly ProfissionalCriarMatricula As New TipoLog(1)

        Public ReadOnly Property Id As Integer

        Private Sub New(id As Integer)
            Me.Id = id
        End Sub
    End Class
End Namespace
