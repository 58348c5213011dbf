Namespace Consulta
    ''' <summary>
    ''' A class's school-year dates and publication flags for the consultations, as Conf.Turma
    ''' resolves them (the school year, then the class's own settings).
    ''' </summary>
    Public NotInheritable Class AnosLetivosService

        ''' <summary>
        ''' Builds the class's school-year view by copying the Conf that Conf.Turma resolves for the
        ''' class and teaching type; when that Conf is unset the caller gets a new
        ''' AnoLetivoConsultas holding only its own defaults.
        ''' </summary>
        Public Shared Function GetAnosLetivos(idTurma As Integer, tipo As Enumeracoes.TiposEnsino) As AnoLetivoConsultas
            Dim result As New AnoLetivoConsultas
            ' A new Conf.Turma is built on every call, so nothing is kept between calls.
            Dim conf = New Conf.Turma(idTurma, tipo).Conf
            ' A type Conf.Turma does not handle leaves Conf unset: nothing is published.
            If conf Is Nothing Then Return result

            ' The copy goes field by field, so a field added to Conf keeps AnoLetivoConsultas's
            ' default until a line for it is added here.
            result.Periodo = conf.Periodo
            result.Inicio1P = conf.Inicio1P
            result.Inicio2P = conf.Inicio2P
            result.Inicio3P = conf.Inicio3P
            result.Fim1P = conf.Fim1P
            result.Fim2P = conf.Fim2P
            result.Fim3P = conf.Fim3P
            ' Each publication flag is copied separately for each of the three periods.
            result.PublicarNotas1P = conf.PublicarNotas1P
            result.PublicarNotas2P = conf.PublicarNotas2P
            result.PublicarNotas3P = conf.PublicarNotas3P
            result.PublicarNotasIntercalares1P = conf.PublicarNotasIntercalares1P
            result.PublicarNotasIntercalares2P = conf.PublicarNotasIntercalares2P
            result.PublicarNotasIntercalares3P = conf.PublicarNotasIntercalares3P
            result.PublicarSinteses1P = conf.PublicarSinteses1P
            result.PublicarSinteses2P = conf.PublicarSinteses2P
            result.PublicarSinteses3P = conf.PublicarSinteses3P
            result.PublicarSintesesIntercalares1P = conf.PublicarSintesesIntercalares1P
            result.PublicarSintesesIntercalares2P = conf.PublicarSintesesIntercalares2P
            result.PublicarSintesesIntercalares3P = conf.PublicarSintesesIntercalares3P
            result.PDAsPriCicloPorDisciplina = conf.PDAsPriCicloPorDisciplina
            ' UsaSemestres is copied as is; the period dates above do not depend on it.
            result.UsaSemestres = conf.UsaSemestres
            Return result
        End Function

    End Class
End Namespace
