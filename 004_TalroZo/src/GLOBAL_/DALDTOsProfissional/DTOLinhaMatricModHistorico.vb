' Carries one history row for a grade: a Double value, two dates, three Boolean flags, an integer
' key and a free-text note. The single constructor fills all of them, but every property stays
' publicly settable afterwards.
Namespace GLOBAL_.DALDTOsProfissional

    Public Class DTOLinhaMatricModHistorico

        Public Property _PKLinhaMatricModHistorico As Integer

        Public Property _Nota As Double

        Public Property _DataNota As Date

        Public Property _NotaTipoProposta As Boolean

        Public Property _DataCriacaoRegisto As Date

        Public Property _CriteriosAvaliacao As Boolean

        Public Property _EpocaRecuperacao As Boolean

        Public Property _FKDocenteLancouNota As Integer
        Public Property NotaObs As String

        Public Sub New(PKLinhaMatricModHistorico As Integer, Nota As Double, DataNota As Date, NotaTipoProposta As Boolean, DataCriacaoRegisto As Date, CriteriosAvaliacao As Boolean, EpocaRecuperacao As Boolean, FKDocenteLancouNota As Integer, notaObs As String)
            _PKLinhaMatricModHistorico = PKLinhaMatricModHistorico
            _Nota = Nota
            _DataNota = DataNota
            _NotaTipoProposta = NotaTipoProposta
            _DataCriacaoRegisto = DataCriacaoRegisto
            _CriteriosAvaliacao = CriteriosAvaliacao
            _EpocaRecuperacao = EpocaRecuperacao
            _FKDocenteLancouNota = FKDocenteLancouNota
            ' VB names ignore case, so the parameter notaObs hides the property NotaObs. Without
            ' Me. this line would assign the parameter to itself and leave the property Nothing.
            Me.NotaObs = notaObs
        End Sub
    End Class
End Namespace
