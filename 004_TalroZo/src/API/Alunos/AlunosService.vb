' Sorts a student sequence by building an AlunosSortingService for the given app and school and
' passing the caller's selectors straight through.
Imports MilaLia.Core.Shared


Namespace API.Alunos

    Public Class AlunosService
        Public Shared Sub SetStudentsSorted(Of T)(ByRef students As IEnumerable(Of T), ByVal name As Func(Of T, String), ByVal number As Func(Of T, Integer), process As Func(Of T, Integer), app As AppItem, idEscola As Integer)
            Dim sser As New GLOBAL_.AlunosSortingService(app, idEscola)
            sser.SetStudentsSorted(students, name, number, process)
        End Sub
    End Class


End Namespace
