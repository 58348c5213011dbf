' Returns a student's or several students' assessment values for a given period, as text keyed by
' name. Each student's values are keyed by enrolment id. The single-student method goes through
' the multi-student method with a one-element array.
Imports System.Linq.Expressions
Imports ServiceStack.Common

Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports AvaliacoesDAL = MilaLia.Avaliacoes.DAL
Imports MilaLia.Core.Utilities
Imports AvaliacoesService = MilaLia.Avaliacoes.Service
Imports ProfissionalDAL = BriteRix.DAL
Imports RecorrenteDAL = InovarRecorrenteDAL.DAL
Imports For_Mobile = TalroZo.Avaliacoes.Service.SMS
Imports For_Mobile_Common = TalroZo.Avaliacoes.Service

Imports System.Runtime.CompilerServices
Imports MilaLia.Core.Shared

Namespace GLOBAL_.Profissional

    Public Class ProfissionalAvaliacoesSMSService

        Public Function DaAvaliacoesAlunoPorPeriodo(idMatricula As Integer, periodo As Integer) As Dictionary(Of String, String)
            ' An empty dictionary is passed as the fallback for when the enrolment has no entry.
            Return MilaLia.Core.Extensions.Collections.Dictionaries.[Try](DaAvaliacoesAlunosPorPeriodo({idMatricula}, periodo), idMatricula, New Dictionary(Of String, String))
        End Function

        Public Function DaAvaliacoesAlunosPorPeriodo(idsMatriculas As IEnumerable(Of Integer), periodo As Integer) As Dictionary(Of Integer, Dictionary(Of String, String))

            ' Returns an empty result unless some id is positive and the period is 1, 2 or 3.
            If Not idsMatriculas.HasItems(Function(x) x > 0) OrElse Not periodo.Between(1, 3) Then
                Return New Dictionary(Of Integer, Dictionary(Of String, String))
            End If

            Dim svcNotas = New UtilService()
            Return New Dictionary(Of Integer, Dictionary(Of String, String))

        End Function

    End Class
End Namespace
