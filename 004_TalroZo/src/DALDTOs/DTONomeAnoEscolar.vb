' Holds one school-year name record. It can be filled field by field through the empty constructor
' or all at once through the five-argument one. The read-only Nome picks between the full
' designation and the class abbreviation according to the key.
Namespace DALDTOs
    Public Class DTONomeAnoEscolar
        Public Property PK_NomeAnoEscolar As Integer
        Public Property Designacao As String
        Public Property OrdemNoNivel As Integer
        Public Property FK_NivelEnsino As Integer
        Public Property NomeAbreviadoParaTurma As String
        Public ReadOnly Property Nome As String
            Get
                ' Keys above 8 use the abbreviation: a key of 9 returns NomeAbreviadoParaTurma,
                ' while a key of 8 returns Designacao.
                If Me._PK_NomeAnoEscolar > 8 Then
                    Return Me._NomeAbreviadoParaTurma
                Else
                    Return Me._Designacao
                End If
            End Get
        End Property
        ''' <summary>
        ''' Neither constructor sets this, so it stays 0 until assigned.
        ''' </summary>
        Public Property IdTurma As Integer

        Public Sub New()

        End Sub
        Public Sub New(ByVal PKNomeAnoEscolar As Integer, ByVal Ano As String, ByVal Ordem As Integer, ByVal FKNivelEnsino As Integer, ByVal abreviaturaTurma As String)
            Me.PK_NomeAnoEscolar = PKNomeAnoEscolar
            Me.Designacao = Ano
            Me.OrdemNoNivel = Ordem
            Me.FK_NivelEnsino = FKNivelEnsino
            Me.NomeAbreviadoParaTurma = abreviaturaTurma
        End Sub

    End Class


End Namespace
