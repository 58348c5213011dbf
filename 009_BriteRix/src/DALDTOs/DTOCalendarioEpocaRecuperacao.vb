Namespace DALDTOs
    ''' <summary>
    ''' One exam of a recovery period: which module of which subject, when and where it is held, and
    ''' with which teacher.
    ''' </summary>
    Public Class DTOCalendarioEpocaRecuperacao
        Public Property PK_CalendarioEpocaRecuperacao As Integer

        ''' <summary>
        ''' FK_Disciplina and FK_Modulo are stored separately. Nothing here checks that the module
        ''' belongs to the subject.
        ''' </summary>
        Public Property FK_EpocaRecuperacao As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_Modulo As Integer

        ''' <summary>
        ''' Codigo_Modulo, Numero_Modulo and Nome_Modulo describe the module that FK_Modulo points
        ''' to. They are copied as given and not looked up from the key.
        ''' </summary>
        Public Property Codigo_Modulo As String

        Public Property Numero_Modulo As Integer

        Public Property Nome_Modulo As String

        ''' <summary>
        ''' The exam date, hour and room are plain strings, never parsed. Their format is whatever
        ''' the caller passes, and they cannot be compared as dates here.
        ''' </summary>
        Public Property Data_Prova As String
        Public Property Hora_Prova As String
        Public Property Sala_Prova As String
        Public Property FK_Professor As Integer
        Public Property Nome_Professor As String
        ''' <summary>
        ''' Holds the caller's dictionary by reference, so later changes by the caller show here.
        ''' </summary>
        Public Property _DictPKCalendaFKDisciplinasDoMesmoModulo As Dictionary(Of Integer, Integer)

        ''' <summary>
        ''' Writes the backing fields directly. The only constructor takes every value, so there is
        ''' no parameterless creation.
        ''' </summary>
        Public Sub New(ByVal PKCalendarioEpocaRecuperacao As Integer, ByVal FKEpocaRecuperacao As Integer, ByVal FKDisciplina As Integer, ByVal FKModulo As Integer, ByVal CodigoModulo As String, ByVal NumeroModulo As Integer, ByVal NomeModulo As String, ByVal DataProva As String, ByVal HoraProva As String, ByVal SalaProva As String, ByVal FKProfessor As Integer, ByVal NomeProfessor As String, ByVal DictPKCalendaFKDisciplinasDoMesmoModulo As Dictionary(Of Integer, Integer))
            ' Assigning the underscore names writes the auto-property backing fields directly,
            ' which sets the same values as assigning the properties.
            _PK_CalendarioEpocaRecuperacao = PKCalendarioEpocaRecuperacao
            _FK_EpocaRecuperacao = FKEpocaRecuperacao
            _FK_Disciplina = FKDisciplina
            _FK_Modulo = FKModulo
            _Codigo_Modulo = CodigoModulo
            _Numero_Modulo = NumeroModulo
            _Nome_Modulo = NomeModulo
            _Data_Prova = DataProva
            _Hora_Prova = HoraProva
            _Sala_Prova = SalaProva
            _FK_Professor = FKProfessor
            _Nome_Professor = NomeProfessor
            ' Whatever dictionary is passed is stored as it is, Nothing included.
            _DictPKCalendaFKDisciplinasDoMesmoModulo = DictPKCalendaFKDisciplinasDoMesmoModulo
        End Sub
    End Class
End Namespace
