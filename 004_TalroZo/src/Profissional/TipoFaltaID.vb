Namespace Profissional

    ''' <summary>
    ''' The kinds of absence of the professional absences' rows (Fk_TipoFalta) that the summaries split.
    ''' </summary>
    Public Enum TipoFaltaID
        ' Valued as D_TipoFalta numbers them (BriteRix.DAL.TipoFaltasEnum: 1 unjustified, 2 material, 4 justified,
        ' 5 punctuality); no file gives the still-to-justify kind, which takes the next free number.
        Injustificada = 1
        Participacao_ComFaltaMaterial = 2
        Justificada = 4
        InjustificadaDeAtraso = 5
        PorJustificar = 6
    End Enum

End Namespace
