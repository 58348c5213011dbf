' Supplies part of a print service: a routine that blanks selected columns of a DataTable unless a
' flag keeps them, and two data-shape classes. NotasPropostas pairs a student's identifying
' strings with a flat list of proposals, each tagged with a period number. DTOS03GTelerik nests
' students, their subjects and per-period assessments as plain properties. No member here calls
' another, so no call order is required.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports SisoDb.Sql2005.Sql2005DbQueryContext
Imports i9.Services.CredentialManager
Imports SisoDb.Sql2005
Imports System.Data.SqlClient
Imports SisoDb
Imports System.Web
Imports TalroZo.DALDTOs.DTOBOIdentAluno
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite
Imports System.Security.Principal
Imports galnevex.endpoint.api.Services
Imports i9.Services
Imports System.Net.Mail
Imports MilaLia.Core.BO
Imports MilaLia.Notificacoes
Imports ServiceStack.Text
Imports MilaLia.Core
Imports InovarDal.OrmLiteExtensions
Imports BelmeRex.API.BO
Imports ServiceStack.OrmLite.SqlServer
Imports SubSonic
Imports MilaLia.Auxilio
Imports RestSharp
Imports RestSharp.Serialization.Json
Imports System.Data.OleDb
Imports TalroZo.DALDTOs.DTOBOIdentDisciplina
Imports TalroZo.DALDTOs.DTOBOIdentOfertaCurricular
Imports MilaLia.Avaliacoes
Imports TalroZo.DALDTOs.DTOBOIdentAvaliacao

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Changes the caller's table in place. When comFaltas is False, each row's cell in any column
    ''' whose name begins with FI or FJ becomes a fixed run of spaces ending in a period, so the
    ''' original values no longer print. The prefix match is case-sensitive, so a column FI1 is
    ''' cleared but fi1 is not.
    ''' </summary>
    Public Shared Sub S03_CheckAndClearFaltasDatatable(ByVal comFaltas As Boolean, ByVal dt As DataTable)
        If comFaltas Then
            Return
        End If
        If dt.Rows.Count = 0 Then
            Return
        End If
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                If c.ColumnName.StartsWith("FI") OrElse c.ColumnName.StartsWith("FJ") Then
                    r(c) = "                  ."
                End If
            Next
        Next
    End Sub

    Public Class NotasPropostas
        Public Property NumeroMatricula As String
        Public Property NomeAluno As String
        Public Property NumeroProcesso As String
        ''' <summary>
        ''' Created with New, so proposals can be added without first assigning a list.
        ''' </summary>
        Public Property ListaDePropostas As New List(Of Proposta)
        Public Class Proposta
            Public Property Disciplina As String
            Public Property PropostaCriterio As String
            Public Property PropostaProfessor As String
            Public Property Nota As String
            Public Property Periodo As Integer
        End Class
    End Class

    Public Class DTOS03GTelerik
        ''' <summary>
        ''' Unlike ListaDePropostas, this list and the nested ones start as Nothing and must be
        ''' assigned before items are added.
        ''' </summary>
        Public Property alunos As List(Of Aluno)
        Public Property alineas As String
        Public Property lengedaNotas As String
        Public Class Aluno
            Public Property numMatricula As Integer
            Public Property nome As String
            Public Property averbamento As String
            Public Property numProcesso As Integer
            Public Property disciplinas As List(Of Disciplina)

            Public Class Disciplina
                Public Property dtoDisciplina As DALDTOs.DTODisciplinasTurma
                Public Property avaliacoes As List(Of Avaliacao)
                Public Property cif As String
                Public Property cf As String

                Public Class Avaliacao
                    Public Property idPeriodo As Integer
                    Public Property avaliacao As String
                End Class
            End Class
        End Class
    End Class


End Class
End Namespace
