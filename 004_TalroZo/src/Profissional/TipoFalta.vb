Namespace Profissional

    ''' <summary>
    ''' The kinds of absence of the interim syntheses' absence rows (TipoFalta) that P051I totals.
    ''' </summary>
    Public Enum TipoFalta
        ' Valued as D_TipoFalta numbers them (BriteRix.DAL.TipoFaltasEnum: 1 unjustified, 3 disciplinary,
        ' 4 justified).
        Falta_Injustificada = 1
        Falta_Disciplinar = 3
        Falta_Justificada = 4
    End Enum

End Namespace
