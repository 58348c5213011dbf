' Holds one school-manual record for a student: registration number, dates, the Manual object,
' class, state, value, subsidy and grant flags, plus keys for the manual's school-year entry, the
' student, the class and the year. Two constructors assign different subsets of these, and nothing
' else happens in the class.
Imports ManuaisEscolares.Models


Namespace DALDTOsSASE
    Public Class DTOManualEscolarAluno

        Public Property IdManualAluno As Integer
        Public Property NRegisto As Integer
        Public Property Data As Date
        Public Property Manual As Manual
        Public Property Turma As String
        Public Property IdEstado As Integer
        Public Property Valor As Double
        Public Property Subsidio As Boolean
        Public Property Devolucao As Date
        Public Property IdCandidatura As Integer
        Public Property FK_ManualEscolarAnoLetivo As Integer
        ''' <summary>
        ''' Neither constructor assigns FK_Aluno, FK_Turma or FK_Ano, so they stay 0 until a caller
        ''' sets them through the properties.
        ''' </summary>
        Public Property FK_Aluno As Integer
        Public Property FK_Turma As Integer
        Public Property FK_Ano As Integer
        Public Property Bolsa As Boolean

        ''' <summary>
        ''' The idManualEscolarAnoLetivo argument is stored in FK_ManualEscolarAnoLetivo, and only
        ''' this constructor assigns Bolsa.
        ''' </summary>
        Public Sub New(idmanualaluno As Integer, nregisto As Integer, data As Date, manual As Manual, turma As String, idestado As Integer, valor As Double, subsidio As Boolean, devolucao As Date, idcandidatura As Integer, idManualEscolarAnoLetivo As Integer,
                       Bolsa As Boolean)
            Me.IdManualAluno = idmanualaluno
            Me.NRegisto = nregisto
            Me.Data = data
            Me.Manual = manual
            Me.Turma = turma
            Me.IdEstado = idestado
            Me.Valor = valor
            Me.Subsidio = subsidio
            Me.Devolucao = devolucao
            Me.IdCandidatura = idcandidatura
            Me.FK_ManualEscolarAnoLetivo = idManualEscolarAnoLetivo
            Me.Bolsa = Bolsa
        End Sub


        ''' <summary>
        ''' This shorter form takes no class, state, value, subsidy, candidature or Bolsa argument.
        ''' Bolsa is never assigned here and keeps its default of False.
        ''' </summary>
        Public Sub New(idmanualaluno As Integer, nregisto As Integer, data As Date, manual As Manual, devolucao As Date, idManualEscolarAnoLetivo As Integer)
            Me.IdManualAluno = idmanualaluno
            Me.NRegisto = nregisto
            Me.Data = data
            Me.Manual = manual
            Me.Turma = Turma
            Me.IdEstado = IdEstado
            Me.Valor = Valor
            Me.Subsidio = Subsidio
            Me.Devolucao = devolucao
            Me.IdCandidatura = IdCandidatura
            Me.FK_ManualEscolarAnoLetivo = idManualEscolarAnoLetivo
        End Sub
    End Class
End Namespace
