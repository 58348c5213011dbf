Imports MilaLia.Core.Shared

Namespace SemestresProfissional
    ''' <summary>
    ''' The database the vocational timetable's own queries (SemestresProfissional.HorarioService) run on: the
    ''' vocational one, where H_HorarioDatas lives (HorarioData's SubSonicProvider).
    ''' </summary>
    Friend Module CommunityAppBd
        Friend Const CommunityApp As BdItem = BdItem.Profissional
    End Module
End Namespace
