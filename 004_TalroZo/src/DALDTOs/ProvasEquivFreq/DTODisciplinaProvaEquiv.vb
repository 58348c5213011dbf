Namespace DALDTOs.ProvasEquivFreq
''' <summary>
''' A subject of the official equivalence-to-attendance exams of one school year and level: the
''' exam code, the subject, and which parts the exam has. An exam has an oral part where the oral
''' is obligatory, a practical part for the artistic and physical subjects, and a written part for
''' the others.
''' </summary>
Public Class DTODisciplinaProvaEquiv

    ''' <summary>
    ''' The exam's official code (the key of the year's table).
    ''' </summary>
    Public Property Codigo As Integer
    Public Property Nivel As EnsinoBasico.NivelEnsino
    Public Property FK_Disciplina As Integer
    Public Property NomeDisciplina As String
    Public Property Classificativa As Boolean
    Public Property OralObrigatoria As Boolean
    Public Property ExpressaoArtistica As Boolean

    Public Sub New(ID As Integer, Nivel As EnsinoBasico.NivelEnsino, DisciplinaID As Integer, DisciplinaNome As String, Classificativa As Boolean, Obrig As Boolean, IsExpArtistica As Boolean)
        Me.Codigo = ID
        Me.Nivel = Nivel
        Me.FK_Disciplina = DisciplinaID
        Me.NomeDisciplina = DisciplinaNome
        Me.Classificativa = Classificativa
        Me.OralObrigatoria = Obrig
        Me.ExpressaoArtistica = IsExpArtistica
    End Sub

    ''' <summary>
    ''' Written part (PE).
    ''' </summary>
    Public ReadOnly Property TemPE As Boolean
        Get
            Return Not ExpressaoArtistica
        End Get
    End Property

    ''' <summary>
    ''' Oral part (PO).
    ''' </summary>
    Public ReadOnly Property TemPO As Boolean
        Get
            Return OralObrigatoria
        End Get
    End Property

    ''' <summary>
    ''' Practical part (PP).
    ''' </summary>
    Public ReadOnly Property TemPP As Boolean
        Get
            Return ExpressaoArtistica
        End Get
    End Property

End Class
End Namespace
