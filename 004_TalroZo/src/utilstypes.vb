''' <summary>
''' The values the class migrations of TurmaService compare a school's levels, a new class's
''' secretary and the enrolments' situations with. A module, so that files of TalroZo name its
''' enums bare (TurmaService.MigracaoCiclos imports it as TalroZo.utilstypes).
''' </summary>
Public Module utilstypes

    ''' <summary>
    ''' A school's teaching levels (EscolasAgrupamentoNivelEnsino.Fk_NivelEnsino), valued as
    ''' GLOBAL_.NivelEnsino numbers them; IND_Ensino_Basico is the enrolment with no level set
    ''' (0, the value NivelEnsino leaves unused), which a migration leaves behind.
    ''' </summary>
    Public Enum nivel_ensino
        IND_Ensino_Basico = 0
        Pre_Escolar = 1
        Ensino_Basico_1Ciclo = 2
        Ensino_Basico_2Ciclo = 3
        Ensino_Basico_3Ciclo = 4
    End Enum

    ''' <summary>
    ''' A new class's secretary (Turma.Fk_ProfessorSecretario): none yet, 0 like the class
    ''' director the migrations set beside it.
    ''' </summary>
    Public Enum ProfessorSecretarioAno
        NãoDefinido = 0
    End Enum

    ''' <summary>
    ''' Matricula.Fk_SituacaoDaMatricula: 1 the active enrolment, as the services' queries compare it.
    ''' </summary>
    Public Enum SituacaoDaMatricula
        Activa = 1
    End Enum

    ''' <summary>
    ''' LinhaMatricula.Fk_SituacaoMatricula of a new line: 1 matriculated (DALENSINOBASICO.SituacaoMatricula.Matriculado).
    ''' </summary>
    Public Enum EstadoLinhaMatricula
        Activa = 1
    End Enum

End Module
