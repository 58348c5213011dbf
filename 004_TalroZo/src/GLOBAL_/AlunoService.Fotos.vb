Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>
        ''' Stores the student's photo (resized and rotated as the photos the school loads are), with the log of the
        ''' change; returns the image's id.
        ''' </summary>
        Public Function GravaFoto(idAluno As Integer, foto As Byte(), idUser As Integer, user As String, ip As String) As Integer
            Return New EnsinoBasico.ImagensService().GravaFotoAlunoResizedAndRotated(idAluno, foto, idUser, user, ip)
        End Function

    End Class
End Namespace
