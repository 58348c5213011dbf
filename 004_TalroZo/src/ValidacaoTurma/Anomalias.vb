' Lists the kinds of anomaly that a class validation can report, each paired with a Portuguese
' Description text. The members carry no explicit values, so they are numbered from 0 in
' declaration order, up to 27 for the last of the 28.
Imports TalroZo.ValidacaoTurma

Namespace ValidacaoTurma
''' <summary>
''' Because the values are implicit, inserting, removing or reordering members shifts the number of
''' every member after the change, which matters wherever these values are stored or compared as
''' integers.
''' </summary>
Public Enum Anomalias

    ''' <summary>
    ''' As the first member this is 0, the default of any uninitialised Anomalias variable or field.
    ''' </summary>
    <ComponentModel.Description("Validação Habilitações")>
    ValidacaoHabilitacoes

    ''' <summary>
    ''' This member and the next describe the same check on exams in points, split between
    ''' habilitações and matriculas.
    ''' </summary>
    <ComponentModel.Description("Exames em pontos nas habilitações")>
    ExamesEmPontosHabilitacoes

    <ComponentModel.Description("Exames em pontos nas matriculas")>
    ExamesEmPontosMatriculas

    <ComponentModel.Description("Numero de disciplinas incorrecto por componente nas habilitações")>
    DisciplinasIncorrectasPorComponentesNasHabilitacoes

    <ComponentModel.Description("Disciplinas repetidas nas matriculas")>
    DisciplinasRepetidasMatricula

    <ComponentModel.Description("Situação da matricula que não corresponde com a suposta situação presente nas habilitações")>
    SituacoesMatriculaEDisciplinaNaoFazemCorrespondenciaComHabilitacoes

    <ComponentModel.Description("Lingua estrangeira não corresponde com as linguas das habilitações")>
    LENaoCorrespondemComHabilitacoes

    <ComponentModel.Description("Alunos com transições erradas")>
    AlunosComTransicoesErradas

    <ComponentModel.Description("Turma com disciplinas fora do curso da turma.")>
    TurmaComDisciplinasForaCurso

    <ComponentModel.Description("Alunos com habilitações sem disciplinas")>
    AlunosComHabilitacoesSemDisciplinas

    <ComponentModel.Description("Alunos sem notas de exame nas habilitações")>
    AlunosSemNotasExames

    <ComponentModel.Description("Alunos com mais que uma habilitações")>
    AlunosComMaisQueUmaHabilitacao

    <ComponentModel.Description("Alunos com notas finais negativas nas habilitações")>
    AlunosComNotasFinaisNegativasNasHabilitacoes

    <ComponentModel.Description("Alunos com duas ou mais negativas seguidas na mesma disciplina")>
    AlunosComNegativasSeguidasNasHabilitacoes

    <ComponentModel.Description("Alunos com habilitações nos cursos antigos")>
    AlunosComHabilitacoesEmCursosAntigos

    ''' <summary>
    ''' The limits 20 here and 8 in the next member appear only in the Description text; the enum
    ''' holds no threshold value.
    ''' </summary>
    <ComponentModel.Description("Alunos com notas finais nas habilitações superiores a 20")>
    AlunosComNotasFinaisSuperioresA20Habilitacoes

    <ComponentModel.Description("Alunos com notas inferiores a 8")>
    AlunosComNotasInferioresA8

    <ComponentModel.Description("Alunos com falta de notas nas habilitações")>
    AlunosComFaltaNotasNasHabilitacoes

    <ComponentModel.Description("Alunos com habilitações ativas incorretas")>
    AlunosComHabActivaIncorrecta

    <ComponentModel.Description("Turma com falta de disciplinas")>
    TurmaComFaltaDeDisciplinas

    ''' <summary>
    ''' The exclusion named in this description is text only; nothing in the enum applies it.
    ''' </summary>
    <ComponentModel.Description("Alunos com precedências (não aplicável a alunos de cursos ao abrigo do DL 55/2018)")>
    AlunosComPrecedencias

    <ComponentModel.Description("Alunos com matriculas incompletas 10º Ano")>
    AlunosComMatriculasIncompletas10Ano

    <ComponentModel.Description("Alunos matriculados em melhoria com a disciplina já concluida com exame")>
    AlunosComMelhoriasJaComNotasExame

    <ComponentModel.Description("Alunos sem habilitações")>
    AlunosSemHabilitacoes

    <ComponentModel.Description("Alunos com exames e sem notas finais")>
    AlunosComExamesESemNotasFinais

    <ComponentModel.Description("Alunos com varias habilitações no mesmo curso")>
    AlunosComVariasHabsNoMesmoCurso

    <ComponentModel.Description("Alunos com NT e notas negativas no mesmo ano")>
    AlunosComNTENegativas

    ''' <summary>
    ''' Value 27; its name speaks of a change in the transition while its Description speaks of a
    ''' possible voluntary retention.
    ''' </summary>
    <ComponentModel.Description("Alunos com possivel retenção voluntária")>
    AlunosComAlteracaoNaTransicao

End Enum
End Namespace
