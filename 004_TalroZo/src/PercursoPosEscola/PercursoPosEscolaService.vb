' Keeps a student's post-school pathway records. It offers the selectable situations, loads a
' student's records, turns them into school-record DTOs with a derived school year, and saves or
' deletes single records.
Imports InovarDal.DALIDENT
Imports System.Web

Imports System.Data.SqlClient
Imports System.Transactions
Imports InovarDal.DALIDENTTableAdapters
Imports InovarDal.DALIDENT.Tables
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions.Enums
Imports MilaLia.Core.Extensions.Numeric
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.ComportamentoAluno
Imports SubSonic

Namespace PercursoPosEscola
Public Class PercursoPosEscolaService

    ''' <summary>
    ''' Eleven situations in a fixed order; the list is built anew on each call, so callers may
    ''' change it.
    ''' </summary>
    Public Shared Function GetSituacoes() As List(Of Situacao)
        Return New List(Of Situacao)() From {
            Situacao.Empregado, Situacao.AProcuraEmprego, Situacao.TrabalhadorPorContaPropia,
                  Situacao.AFrequentarEstagioProfissional, Situacao.EmFormacaoNivelPosSecundario, Situacao.AFrequentarEnsinoSuperior,
                  Situacao.ImpedidoTrabalhar, Situacao.EmigranteOuEmVias, Situacao.DedicadoOutroProjeto, Situacao.AFrequentarEnsinoSecundario,
                  Situacao.AFrequentarEnsinoProfissionalVocacional
        }
    End Function

    Public Shared Function [Get](idAluno As Integer) As List(Of InovarDal.DALIDENT.PercursoPosEscola)
        Return (New PercursoPosEscolaCollection()).Where(InovarDal.DALIDENT.PercursoPosEscola.Columns.Fk_Aluno, idAluno).Load().GetList()
    End Function

    ''' <summary>
    ''' Each record fills both the post-school fields and the general date and situation fields, and
    ''' the situation's enum description becomes the text.
    ''' </summary>
    Public Shared Function GetWithPercursoDto(idAluno As Integer) As List(Of DTOPercursoEscolarAluno)
        Dim percursos As List(Of InovarDal.DALIDENT.PercursoPosEscola) = [Get](idAluno)
        Dim dtos As New List(Of DTOPercursoEscolarAluno)
        For Each percurso As InovarDal.DALIDENT.PercursoPosEscola In percursos
            Dim dto As New DTOPercursoEscolarAluno()
            dto.IdPercursoPosEscola = percurso.Pk_PercursoPosEscola
            dto.DataPosEscola = percurso.Data
            dto.SituacaoPosEscola = percurso.Situacao
            dto.VinculoPosEscola = percurso.Vinculo
            dto.ExercicioPosEscola = percurso.ExercicioProfissao
            dto.Situacao = CType(percurso.Situacao, Situacao).GetDescription()
            dto.Data = percurso.Data
            ' Months before September count toward the school year that began in the previous
            ' calendar year. Month 5 of 2020 gives 2019 and the text "2019/20"; month 10 of 2020
            ' gives 2020 and "2020/21".
            dto.AnoLectivo_Inteiro = If(percurso.Data.Month < 9, percurso.Data.Year - 1, percurso.Data.Year)
            dto.AnoLectivo_Texto = CStr(dto.AnoLectivo_Inteiro) & "/" & (dto.AnoLectivo_Inteiro + 1).ToString().Substring(2, 2)
            ' Every DTO built here is flagged as a manual entry.
            dto.Registo_Manual = True
            dtos.Add(dto)
        Next
        Return dtos
    End Function

    ''' <summary>
    ''' The situation is stored as the integer that GetWithPercursoDto later casts back to Situacao.
    ''' </summary>
    Public Shared Sub Save(id As Integer, idAluno As Integer, data As Date, situacao As Integer, vinculo As Integer, exercicio As Integer)
        With New InovarDal.DALIDENT.PercursoPosEscola(id)
            .Fk_Aluno = idAluno
            .Data = data
            .Situacao = situacao
            .Vinculo = vinculo
            .ExercicioProfissao = exercicio
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Deletes by primary key only.
    ''' </summary>
    Public Shared Sub Delete(id As Integer)
        ActiveRecord(Of InovarDal.DALIDENT.PercursoPosEscola).Delete(id)
    End Sub

End Class
End Namespace
