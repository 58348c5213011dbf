Namespace DALDTOs
''' <summary>
''' A student's absences in a subject and period for the MISI export: the totals of absence
''' types 4 (TotalFaltasP) and 1 (TotalFaltasJ).
''' </summary>
Public Class DTOFaltasMISI
    Public Property IDTurma As Integer
    Public Property TurmaDoAluno As Boolean
    Public Property IDLinhaMatricula As Integer
    Public Property IDDisciplina As Integer
    Public Property IDMatriz As Integer
    Public Property TotalFaltasP As Integer
    Public Property TotalFaltasJ As Integer
    Public Property Periodo As Integer

    Public Sub New(IDTurma As Integer, TurmaDoAluno As Boolean, IDLinhaMatricula As Integer, IDDisciplina As Integer, IDMatriz As Integer,
                   TotalFaltasP As Integer, TotalFaltasJ As Integer, Periodo As Integer)
        Me.IDTurma = IDTurma
        Me.TurmaDoAluno = TurmaDoAluno
        Me.IDLinhaMatricula = IDLinhaMatricula
        Me.IDDisciplina = IDDisciplina
        Me.IDMatriz = IDMatriz
        Me.TotalFaltasP = TotalFaltasP
        Me.TotalFaltasJ = TotalFaltasJ
        Me.Periodo = Periodo
    End Sub
End Class
End Namespace
