' Carries the identifiers of a student, an enrollment, an education guardian and an application,
' plus a report result pairing affected id sets with report bytes. Shorter constructors chain into
' the five-argument one, filling missing ids with 0, the flag with False and the application with
' AppItem.none.
Imports System.Collections.Generic
Imports MilaLia.Core.Shared

Public Class IdsAlunoMatricula

        ''' <summary>
        ''' Bypasses the chain, so every property keeps its type default.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(idAluno As Integer)
            Me.New(idAluno, 0, 0, False)
        End Sub

        Public Sub New(idAluno As Integer, idMatricula As Integer)
            Me.New(idAluno, idMatricula, 0, False)
        End Sub

        Public Sub New(idAluno As Integer, idMatricula As Integer, idEncEdu As Integer, isEEProprio As Boolean)
            Me.New(idAluno, idMatricula, idEncEdu, isEEProprio, AppItem.none)
        End Sub

        Public Sub New(idAluno As Integer, idMatricula As Integer, idEncEdu As Integer, isEEProprio As Boolean, aplicacao As AppItem)
            Me.IdAluno = idAluno
            Me.IdMatricula = idMatricula
            Me.IdEncEdu = idEncEdu
            Me.IsEncEduProprio = isEEProprio
            Me.IdAplicacao = aplicacao
        End Sub

        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property IdEncEdu As Integer
        Public Property IsEncEduProprio As Boolean
    Public Property IdAplicacao As AppItem
    End Class

    Public Class AlunosReportResult
    ''' <summary>
    ''' Holds Nothing until assigned, since no constructor creates it.
    ''' </summary>
    Public Property AlunosAfectados As List(Of IdsAlunoMatricula)
        Public Property Report As Byte()
End Class
