Namespace InovarProfij

    ''' <summary>
    ''' The kinds of absence the professional events count (Fk_TipoFalta).
    ''' </summary>
    Public Enum TipoFalta
        ' Valued as D_TipoFalta numbers them (BriteRix.DAL.TipoFaltasEnum: 1 unjustified, 4 justified, 5 punctuality);
        ' no file gives the already-justified kind, which takes the next free number.
        Injustificada = 1
        Justificada = 4
        Atraso = 5
        JaJustificada = 7
    End Enum

End Namespace
