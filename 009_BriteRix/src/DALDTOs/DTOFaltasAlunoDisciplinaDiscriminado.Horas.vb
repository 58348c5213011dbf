Namespace DALDTOs
Partial Public Class DTOFaltasAlunoDisciplinaDiscriminado

    ''' <summary>The start of the lesson the absence was marked in (its M_TempoTipoFalta row); "" when not recorded.</summary>
    Public Property HoraInicio As String = ""

    ''' <summary>The end of the lesson the absence was marked in; "" when not recorded.</summary>
    Public Property HoraFim As String = ""

    ''' <summary>The justification reason of a justified absence; 0 when none.</summary>
    Public Property FK_MotivoJustificacaoFalta As Integer

End Class
End Namespace
