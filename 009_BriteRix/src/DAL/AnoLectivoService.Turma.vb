Imports System.Data
Imports SubSonic

Namespace DAL

  Partial Public Class AnoLectivoService

    ''' <summary>The year (e.g. 2024) of the school's active school year; 0 when none is active.</summary>
    Public Function AnoLetivoInteiro(ByVal IDEscola As Integer) As Integer
      Return DB.Select(AnoLectivo.Columns.Ano).From(AnoLectivo.Schema).Where(AnoLectivo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(AnoLectivo.Columns.Activo).IsEqualTo(True).ExecuteScalar(Of Integer)()
    End Function

    ''' <summary>
    ''' The time slots that class IDTurma has of its own in the school year IDAnoLectivo, by Tempo; empty when it
    ''' has none (no default rows, unlike the year's list). Origem names the caller.
    ''' </summary>
    Public Function DaListaTemposLectivos(ByVal IDAnoLectivo As Integer, ByVal IDTurma As Integer, ByVal Origem As String) As List(Of DALDTOs.DTOTemposLectivos)
      Dim DSTempoLectivo As DataSet = DB.Select.From(AnoLectivoTempoLectivoTurma.Schema).Where(AnoLectivoTempoLectivoTurma.Columns.Fk_AnoLectivo).IsEqualTo(IDAnoLectivo).And(AnoLectivoTempoLectivoTurma.Columns.Fk_TurmaSeAplicavel).IsEqualTo(IDTurma).OrderAsc(AnoLectivoTempoLectivoTurma.Columns.Tempo).ExecuteDataSet
      Dim ListaTemposLectivos As New List(Of BriteRix.DALDTOs.DTOTemposLectivos)
      For Each row As DataRow In DSTempoLectivo.Tables(0).Rows
        ListaTemposLectivos.Add(New BriteRix.DALDTOs.DTOTemposLectivos(CInt(row("PK_AnoLectivoTempoLectivo")), CInt(row("FK_AnoLectivo")), CInt(row("Tempo")), If(IsDBNull(row("HoraInicio")), "", CStr(row("HoraInicio"))), If(IsDBNull(row("HoraTermo")), "", CStr(row("HoraTermo")))))
      Next
      Return ListaTemposLectivos
    End Function

    ''' <summary>The time slots of class FK_Turma in the school year AnoLectivo (e.g. 2024): its own where it has any, else the year's.</summary>
    Public Function DaListaTemposLectivosByAnoLectivo(ByVal AnoLectivo As Integer, ByVal FK_Turma As Integer) As List(Of DALDTOs.DTOTemposLectivos)
      Dim IDAnoLectivo As Integer = New Briterix.DAL.AnoLectivo(Briterix.DAL.AnoLectivo.Columns.Ano, AnoLectivo).Pk_AnoLectivo()
      Dim temposTurma = DaListaTemposLectivos(IDAnoLectivo, FK_Turma, "DaListaTemposLectivosByAnoLectivo")
      Return If(temposTurma.Count > 0, temposTurma, DaListaTemposLectivos(IDAnoLectivo))
    End Function

    ''' <summary>Saves the class's own time slots, as GravaTemposLectivos does for the year's (key 0 inserts).</summary>
    Public Sub GravaTemposLectivos(ByVal PKAnoLectivo As Integer, ByVal Lista As List(Of BriteRix.DALDTOs.DTOTemposLectivos), ByVal IDTurma As Integer, ByVal UtilizadorLOG As String)
      For Each row As BriteRix.DALDTOs.DTOTemposLectivos In Lista
        Dim tempo As New AnoLectivoTempoLectivoTurma(row.PK_AnoLectivoTempoLectivo)
        tempo.Fk_AnoLectivo = PKAnoLectivo
        tempo.Fk_TurmaSeAplicavel = IDTurma
        tempo.Tempo = row.Tempo
        tempo.HoraInicio = If(row.HoraInicio = "  :", "", row.HoraInicio)
        tempo.HoraTermo = If(row.HoraTermo = "  :", "", row.HoraTermo)
        tempo.Save(UtilizadorLOG)
      Next
    End Sub

  End Class

End Namespace
