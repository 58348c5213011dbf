' Defines fixed integer codes for teaching levels, nested inside an otherwise empty class.
Namespace CadernetaDoAluno

    Public Class InfoCursosEnsinoCaderneta
        Enum NiveisDeEnsino
            PreEscolar = 1
            PrimeiroCiclo = 2
            SegundoCiclo = 3
            ''' <summary>
            ''' Codes are not contiguous: they jump from 3 to 22.
            ''' </summary>
            Creche = 22
        End Enum
    End Class

End Namespace
