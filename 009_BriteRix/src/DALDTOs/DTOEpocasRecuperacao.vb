' Describes a recovery season of one school and school year and whether it is active. Through the
' longer constructor it also holds the season's date range and per-student limits. The longer
' constructor delegates to the shorter one before setting the four extra properties.
Imports SubSonic
Imports BriteRix.DALSubSonic

Namespace DALDTOs
    Public Class DTOEpocasRecuperacao
        Property PK_EpocaRecuperacao As Integer
        Property FK_Escola As Integer
        Property Ano_LectInteiro As Integer
        Property AnoLect_Texto As String
        Property Nome_Epoca As String
        Property Epoca_Activa As Boolean

        ''' <summary>
        ''' Ano_LectInteiro and AnoLect_Texto are both taken as given; nothing here checks that they
        ''' name the same year.
        ''' </summary>
        Sub New(ByVal PKEpocaRecuperacao As Integer, ByVal FKEscola As Integer, ByVal AnoLectInteiro As Integer, ByVal AnoLectTexto As String, ByVal NomeEpoca As String, ByVal EpocaActiva As Boolean)
            _PK_EpocaRecuperacao = PKEpocaRecuperacao
            _FK_Escola = FKEscola
            _Ano_LectInteiro = AnoLectInteiro
            _AnoLect_Texto = AnoLectTexto
            _Nome_Epoca = NomeEpoca
            _Epoca_Activa = EpocaActiva
        End Sub

        ''' <summary>The season's dates and the most subjects and modules a student may sit in it.</summary>
        Property DataInicio As Date
        Property DataFim As Date
        Property MaximoDisciplinas As Integer
        Property MaximoModulos As Integer

        ''' <summary>
        ''' Built this way, all ten properties are set. With the six-argument constructor,
        ''' DataInicio and DataFim stay at the Date default (year 1) and both maxima stay 0.
        ''' </summary>
        Sub New(ByVal PKEpocaRecuperacao As Integer, ByVal FKEscola As Integer, ByVal AnoLectInteiro As Integer, ByVal AnoLectTexto As String, ByVal NomeEpoca As String, ByVal EpocaActiva As Boolean,
                ByVal Inicio As Date, ByVal Fim As Date, ByVal MaxDisciplinas As Integer, ByVal MaxModulos As Integer)
            Me.New(PKEpocaRecuperacao, FKEscola, AnoLectInteiro, AnoLectTexto, NomeEpoca, EpocaActiva)
            DataInicio = Inicio
            DataFim = Fim
            MaximoDisciplinas = MaxDisciplinas
            MaximoModulos = MaxModulos
        End Sub

    End Class
End Namespace
