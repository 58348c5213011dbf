Namespace API.SIGEWeb
    Public Enum TipodeUtilizador
        Aluno = 0
        Professor = 1
        Funcionario = 2
    End Enum

    ''' <summary>
    ''' Feminino is 0, so an unset TipodeSexo reads as Feminino.
    ''' </summary>
    Public Enum TipodeSexo
        Feminino = 0
        Masculino = 1
        Indefinido = 2
    End Enum

    Public Enum TipoHorario
        Aulas = 0
        Actividades = 1
        Apoios = 2
    End Enum

    ''' <summary>
    ''' The day of a timetable cell, numbered like System.DayOfWeek (Domingo = 0).
    ''' </summary>
    Public Enum DiaSemana
        Domingo = 0
        Segunda = 1
        Terca = 2
        Quarta = 3
        Quinta = 4
        Sexta = 5
        Sabado = 6
    End Enum

End Namespace
