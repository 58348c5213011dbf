Namespace P125_Sybenia
    ''' <summary>
    ''' The header of the monthly report of a vocational class.
    ''' </summary>
    Public Class Construtor
        Public Property AnoLetivo As String
        Public Property Curso As String
        Public Property Turma As String
        Public Property Mes As String
        Public Property Notas As String

        Public Sub New(anoLetivo As String, curso As String, turma As String, mes As String, notas As String)
            Me.AnoLetivo = anoLetivo
            Me.Curso = curso
            Me.Turma = turma
            Me.Mes = mes
            Me.Notas = notas
        End Sub
    End Class

    ''' <summary>
    ''' One indicator of the report: its name, a note on how it is counted, its value and the
    ''' detail, as text or as a list of subjects with their modules or of late summaries.
    ''' </summary>
    Public Class Formula
        Public Property Indicador As String
        Public Property Nota As String
        Public Property Valor As String
        Public Property Observacoes As String
        Public Property DisciplinasModulos As List(Of SubDisciplinaModulos.Formula)
        Public Property Sumarios As List(Of SubSumarios.Formula)

        Public Sub New(indicador As String, nota As String, valor As String, observacoes As String)
            Me.Indicador = indicador
            Me.Nota = nota
            Me.Valor = valor
            Me.Observacoes = observacoes
        End Sub

        Public Sub New(indicador As String, nota As String, valor As String, disciplinasModulos As List(Of SubDisciplinaModulos.Formula))
            Me.New(indicador, nota, valor, CStr(Nothing))
            Me.DisciplinasModulos = disciplinasModulos
        End Sub

        Public Sub New(indicador As String, nota As String, valor As String, sumarios As List(Of SubSumarios.Formula))
            Me.New(indicador, nota, valor, CStr(Nothing))
            Me.Sumarios = sumarios
        End Sub
    End Class
End Namespace
