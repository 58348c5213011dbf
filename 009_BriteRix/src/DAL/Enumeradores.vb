Namespace DAL
    ''' <summary>
    ''' The kinds of absence as D_TipoFalta.TipoFalta numbers them (1 unjustified, 2 material,
    ''' 3 disciplinary, 4 justified, 5 punctuality; see ProfessorService.GravaSintesesFaltas and
    ''' Actualizacoes_Funcoes3.CriaTipoFalta). The class summaries count unjustified absences by
    ''' lesson time (1) and by day, a disciplinary order to leave (3), and justified ones by day (4).
    ''' </summary>
    Public Enum TipoFaltasEnum
        FaltaNaoJustificadaAoTempoLectivo = 1
        FaltaMaterial = 2
        FaltaNaoJustificadaAoDia = 3
        FaltajUSTIFICADAaoDia = 4
        FaltaPontualidade = 5
    End Enum

    ''' <summary>
    ''' The kinds of curricular module (ordinary module, FCO, FCT work placement, PAP final project,
    ''' internship), numbered from 1 in that order.
    ''' </summary>
    Public Enum TipoModuloEnum
        Modulo = 1
        FCO = 2
        FCT = 3
        PAP = 4
        Estagio = 5
    End Enum

    ''' <summary>
    ''' The situations of a module enrolment (M_LinhaMatriculaModulo.FK_SituacaoModulo) that the
    ''' prints mark: 4 failed by absences (EF) and 5 annulled, not attended (NF).
    ''' </summary>
    Public Enum Type_SituacaoModulo
        Reprovado = 4
        Anulada = 5
    End Enum
End Namespace
