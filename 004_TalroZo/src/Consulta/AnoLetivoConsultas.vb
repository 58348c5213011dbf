' Holds the settings of one school year as plain auto-properties with no logic of their own: a
' period number and text, global and per-class start and end dates for three periods, twelve
' publication flags, a semester configuration dictionary and two further booleans.
Imports InovarDal.DataStructRegular
Namespace Consulta
Public Class AnoLetivoConsultas
    Property Periodo As Integer
    Property PeriodoTexto As String = ""
    Property Inicio1PGlobal As DateTime
    Property Fim1PGlobal As DateTime
    ''' <summary>
    ''' The global dates for periods two and three start at 1 January 1900. The first global period
    ''' and all per-class dates have no initializer, so they default to DateTime.MinValue.
    ''' </summary>
    Property Inicio2PGlobal As DateTime = New DateTime(1900, 1, 1)
    Property Fim2PGlobal As DateTime = New DateTime(1900, 1, 1)
    Property Inicio3PGlobal As DateTime = New DateTime(1900, 1, 1)
    Property Fim3PGlobal As DateTime = New DateTime(1900, 1, 1)

    Property Inicio1P As DateTime
    Property Inicio2P As DateTime
    Property Inicio3P As DateTime
    Property Fim1P As DateTime
    Property Fim2P As DateTime
    Property Fim3P As DateTime

    Property PublicarNotas1P As Boolean
    Property PublicarNotas2P As Boolean
    Property PublicarNotas3P As Boolean
    Property PublicarNotasIntercalares1P As Boolean
    Property PublicarNotasIntercalares2P As Boolean
    Property PublicarNotasIntercalares3P As Boolean

    Property PublicarSinteses1P As Boolean
    Property PublicarSinteses2P As Boolean
    Property PublicarSinteses3P As Boolean
    Property PublicarSintesesIntercalares1P As Boolean
    Property PublicarSintesesIntercalares2P As Boolean
    Property PublicarSintesesIntercalares3P As Boolean

    ''' <summary>
    ''' With no initializer this stays Nothing until a caller assigns a dictionary.
    ''' </summary>
    Property ConfigSemestres As Dictionary(Of GalmelioDal.IdentOrmModel.OrganizacaoPeriodo, ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
    Property PDAsPriCicloPorDisciplina As Boolean

    Property UsaSemestres As Boolean
End Class
End Namespace
