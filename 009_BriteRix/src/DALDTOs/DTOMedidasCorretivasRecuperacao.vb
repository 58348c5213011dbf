Namespace DALDTOs
    ''' <summary>
    ''' A corrective measure (MC) or a recovery measure (MR) of an enrolment in a subject, with the
    ''' absences it recovers.
    ''' </summary>
    Public Class DTOMedidasCorretivasRecuperacao

        Public Property PK_MedidasCorrectivaRecuperacao As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_Turma As Integer
        Public Property Media_Corretiva As Boolean
        Public Property Tipo_Medida As String
        Public Property Descricao_Medida As String
        Public Property Data_Medida As String
        Public Property FK_MatrizCurricular As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Nome_Disciplina As String
        Public Property Descricao_Modalidade As String
        Public Property Descricao_Avaliacao As String
        ''' <summary>
        ''' The two recovered-absence totals are Doubles, so fractional values are accepted. The
        ''' constructor stores them as given, with no range check.
        ''' </summary>
        Public Property RecupFaltas_Justificadas As Double
        Public Property RecupFaltas_Injust As Double

        ''' <summary>
        ''' All fourteen values are required and copied unchanged. Data_Medida stays a string; the
        ''' DataMomento getter turns it into a Date.
        ''' </summary>
        Public Sub New(ByVal PK_MedidasCorrectivaRecuperacao As Integer, ByVal FK_Matricula As Integer, ByVal FK_Turma As Integer, ByVal Media_Corretiva As Boolean, ByVal Tipo_Medida As String, ByVal Descricao_Medida As String, ByVal Data_Medida As String, ByVal FK_MatrizCurricular As Integer, ByVal Fk_Disciplina As Integer, ByVal Nome_Disciplina As String, ByVal Descricao_Modalidade As String, ByVal Descricao_Avaliacao As String, ByVal RecupFaltas_Justificadas As Double, ByVal RecupFaltas_Injust As Double)
            Me.PK_MedidasCorrectivaRecuperacao = PK_MedidasCorrectivaRecuperacao
            Me.FK_Matricula = FK_Matricula
            Me.FK_Turma = FK_Turma
            Me.Media_Corretiva = Media_Corretiva
            Me.Tipo_Medida = Tipo_Medida
            Me.Descricao_Medida = Descricao_Medida
            Me.Data_Medida = Data_Medida
            Me.FK_MatrizCurricular = FK_MatrizCurricular
            Me.Fk_Disciplina = Fk_Disciplina
            Me.Nome_Disciplina = Nome_Disciplina
            Me.Descricao_Modalidade = Descricao_Modalidade
            Me.Descricao_Avaliacao = Descricao_Avaliacao
            Me.RecupFaltas_Justificadas = RecupFaltas_Justificadas
            Me.RecupFaltas_Injust = RecupFaltas_Injust
        End Sub

        ''' <summary>FK_Matricula under the name some prints use.</summary>
        Public ReadOnly Property fkMatricula As Integer
            Get
                ' fkMatricula has no storage of its own. It returns FK_Matricula on each read, so
                ' the two names can never disagree.
                Return FK_Matricula
            End Get
        End Property

        ''' <summary>Data_Medida read as a date (Date.MinValue when empty).</summary>
        Public ReadOnly Property DataMomento As Date
            Get
                ' The conversion runs on every read rather than once in the constructor. A later
                ' change to Data_Medida therefore shows up at once, and each read pays for the
                ' parse again.
                Return DAL.UtilService.CDateMinha(Data_Medida)
            End Get
        End Property

        Public ReadOnly Property Data As Date
            Get
                ' .Date drops the time of day. A DataMomento of 2:30 PM on some day becomes
                ' midnight of that same day, so comparisons made through Data ignore the hour.
                Return DataMomento.Date
            End Get
        End Property

    End Class
End Namespace
