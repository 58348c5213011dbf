Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The absences counted in periods or hours that add up to whole days.</summary>
Partial Public Class UtilVencimentosFaltasService

    ''' <summary>A working day in hours: the public service's 35-hour week over five days (Law 35/2014, art. 105).</summary>
    Private Const HorasDia As Double = 7

    ''' <summary>A teacher's working day in class periods (the 22 weekly teaching periods over five days, rounded up).</summary>
    Private Const TemposDiaDocente As Double = 5

    ''' <summary>
    ''' Walks the absences in date order adding up the part-day ones (periods or hours); each time they make a
    ''' working day, the absence that completes it is marked as passed to days (PassouTempos_ADias).
    ''' </summary>
    Public Sub CheckPKFaltasFuncionariosPassarTemposDias(ByVal Lista As List(Of DTOVencimentoFaltasDescontar), ByVal Ano As Integer)
        MarcaDiasCompletos(Lista, HorasDia)
    End Sub

    ''' <summary>
    ''' The same for the meal allowance's absences: teachers' periods by a teacher's day, others' hours by a
    ''' working day; at most DiasUteis days are completed.
    ''' </summary>
    Public Sub CheckPKFaltasFuncionariosPassarTemposDias_SubRef(ByVal Lista As List(Of DTOVencimentoFaltasDescontar), ByVal Docente As Boolean, ByVal DiasUteis As Integer, ByVal FKCategoriaProfissional As Integer)
        MarcaDiasCompletos(Lista, If(Docente, TemposDiaDocente, HorasDia), DiasUteis)
    End Sub

    Private Shared Sub MarcaDiasCompletos(ByVal Lista As List(Of DTOVencimentoFaltasDescontar), ByVal Dia As Double, Optional ByVal MaximoDias As Integer = Integer.MaxValue)
        If Lista Is Nothing Then Exit Sub
        Dim Acumulado As Double = 0
        Dim Dias As Integer = 0
        For Each F As DTOVencimentoFaltasDescontar In Lista.Where(Function(x) x.Numero_Tempos > 0).OrderBy(Function(x) GLOBAL_.UtilService.CDateMinha(x.Data_Falta))
            If Dias >= MaximoDias Then Exit For
            Acumulado += F.Numero_Tempos
            If Acumulado >= Dia Then
                F.PassouTempos_ADias = True
                Acumulado -= Dia
                Dias += 1
            End If
        Next
    End Sub

End Class
End Namespace
