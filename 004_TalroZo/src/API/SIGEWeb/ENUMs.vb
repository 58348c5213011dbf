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

End Namespace
