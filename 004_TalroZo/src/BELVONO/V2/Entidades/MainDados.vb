' Container that carries one school year's loaded data for a grouping, including the docência
' lists and a LogManager, so it can be passed around as one object.
Imports MilaLia.Core

Namespace BELVONO.V2.Entidades

  Public Class MainDados

    Public Property AnoLetivo As Int32
    Public Property Agrupamento As D_Agrupamento
    Public Property Inscricoes As List(Of F_Inscricao)
    Public Property Cursos As List(Of D_Curso)
    Public Property Disciplinas As List(Of D_Disciplina)
    Public Property Escolas As List(Of D_Escola)
    Public Property Freguesias As List(Of D_Freguesia)

    'Docencia
    Public Property Docentes As List(Of V2.F_Docencia)
    Public Property ConcelhosDocencia As List(Of V2.D_ConcelhoDocencia)

    Public Property Logger As LogManager

  End Class

End Namespace
