Namespace SASE

    ''' <summary>
    ''' The kinds of SASE aid by id. No file gives a value or lists the others, so it holds the one member
    ''' its caller uses (AuxiliosServiceNew: school supplies), numbered from 1 as ids are.
    ''' </summary>
    Public Enum TipoAuxilio_EnumID As Integer
        MaterialEscolar = 1
    End Enum

End Namespace
