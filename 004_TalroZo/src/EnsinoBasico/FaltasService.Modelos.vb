' Groups one enrolment's absence records for a single class date and time slot, with discipline
' and module data. Each record is a nested Falta holding an id, a type id and an optional motive
' id. Deletion is a flag, not a removal: type id 0 marks a record to be deleted and the record
' stays in the list. The motive helpers act only on records of type 4. The remaining classes are
' plain property holders with no behaviour.
Imports Ionic.Zip
Imports MilaLia.E360WsProxy
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoProfissional
Imports TalroZo.EnsinoRegular.Faltas
Imports TalroZo.gsExportBO
Imports Relatorios.Common
Imports System.Collections.Generic
Imports System.ServiceModel

Namespace EnsinoBasico
Partial Public Class FaltasService

    ''' <summary>
    ''' Agrupar as faltas dos alunos de uma turma por sgrupo, disciplina e por tipo de falta.
    ''' </summary>
    Public Class FaltaMatricula

#Region " Propriedades "
        Public Property IdTurma As Integer
        Public Property IdAluno As Integer

        Public Property Data As DateTime
        Public Property HoraInicio As String
        Public Property HoraTermo As String

        Public Property Id_Matricula As Integer
        Public Property Id_Disciplina As Integer
        Public Property Id_LinhaMatricula As Integer

        Public Property Disciplina As String
        Public Property Faltas As List(Of Falta)
        Public Property Id_MatrizModuloVocacional As Integer

        Public Property Modulo As String

#End Region

#Region " Construtor "
        ''' <summary>
        ''' Inicializa a lista de registos de Falta.
        ''' </summary>
        Public Sub New()
            ' Creating the list here lets the add, mark and motive methods run on a new instance
            ' without a Nothing check.
            Faltas = New List(Of Falta)()
        End Sub
#End Region

#Region " Metodos "
        ''' <summary>
        ''' Marca as faltas que foram removidas para serem efetivamente apagadas da BD.
        ''' </summary>
        ''' <param name="idTipoFalta"></param>
        ''' <remarks></remarks>
        Public Sub MarkAbsenceToDelete(idTipoFalta As Integer)
            ' Only records of the given type are marked, and they stay in the list. Once marked,
            ' their type reads 0, so the type-4 motive methods no longer see them.
            For Each falta As Falta In Faltas.Where(Function(x) x.Id_TipoFalta = idTipoFalta)
                falta.MarkToDelete()
            Next
        End Sub

        Public Sub AddAbsence(id As Integer, idTipoFalta As Integer)
            ' No duplicate check is made, so adding the same id twice gives two records.
            Faltas.Add(New Falta() With {.Id = id, .Id_TipoFalta = idTipoFalta})
        End Sub

        Public Sub AddAbsence(id As Integer, idTipoFalta As Integer, idMotivoJustificacaoFalta As Integer)
            Faltas.Add(New Falta() With {.Id = id, .Id_TipoFalta = idTipoFalta, .Id_MotivoJustificacaoFalta = idMotivoJustificacaoFalta})
        End Sub

        Public Function HasMotive() As Boolean
            ' A motive of Nothing or 0 counts as no motive, so this returns False unless some
            ' type-4 record has a motive above 0.
            Return Faltas.Any(Function(x) x.Id_TipoFalta = 4 AndAlso x.Id_MotivoJustificacaoFalta.HasValue AndAlso x.Id_MotivoJustificacaoFalta.Value > 0)
        End Function

        Public Function GetMotiveId() As Integer
            Dim idMotivo As Integer? = Faltas.Where(Function(x) x.Id_TipoFalta = 4).DefaultIfEmpty(New Falta() With {.Id_MotivoJustificacaoFalta = 0}).FirstOrDefault().Id_MotivoJustificacaoFalta
            Return If(idMotivo.HasValue, idMotivo.Value, 0)
        End Function

        Public Sub SetMotiveID(idMotive As Integer?)
            ' Every type-4 record gets the same value, and Nothing clears them. If there is no
            ' type-4 record, nothing is added.
            For Each falta In Faltas.Where(Function(x) x.Id_TipoFalta = 4)
                falta.Id_MotivoJustificacaoFalta = idMotive
            Next
        End Sub

        ''' <summary>
        ''' Cada registo da tabela de faltas.
        ''' </summary>
        Public Class Falta
            Public Property Id As Integer
            Public Property Id_TipoFalta As Integer
            Public Property Id_MotivoJustificacaoFalta As Integer?

            Public Sub MarkToDelete()
                ' Zero doubles as the deletion flag, so any record whose real type is 0 also reads
                ' as marked.
                Id_TipoFalta = 0
            End Sub

            Public Function MarkedToDelete() As Boolean
                Return Id_TipoFalta = 0
            End Function
        End Class
#End Region

    End Class

    Public Class FaltaAlunoSumario
        Public Property FaltaId As Integer
        Public Property AlunoId As Integer
        Public Property Processo As Integer
        Public Property TipoFaltaId As Integer
        Public Property TipoFalta As String
    End Class

    Public Class FaltaPorTipoEData
        Public Property Pk_Matricula As Integer
        Public Property FK_TipoFalta As Integer
        Public Property DataFalta As DateTime
        Public Property NFaltas As Integer
    End Class

    Public Class ContagemDeFaltasAluno
        Public Property IdMatricula As Integer
        Public Property NumFaltasPeriodo_Pontualidade As Integer
        Public Property NumFaltasTotal_Pontualidade As Integer
        Public Property NumFaltasPeriodo_Material As Integer
        Public Property NumFaltasTotal_Material As Integer
    End Class

End Class
End Namespace
