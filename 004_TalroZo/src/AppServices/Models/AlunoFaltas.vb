' Models one student's absences for a lesson slot and converts them to and from the data-layer DTO
' DALDTOs.DTOAlunoFaltas. The list overload of FromDTOAlunoFaltas first builds a shortened name
' for each student through UtilService. It then sends each DTO through the single-item overload,
' which copies the fields and can force the record disabled. ToDTOAlunoFaltas goes the other way,
' and its list overloads delegate to the single-item version. The Faltas list holds the per-type
' absence entries and is what Disable, AddTiposFaltaQueNaoExistam and IsJustificavel work on.
Imports MilaLia.Core.Extensions.Collections

Namespace AppServices.Models

    Public Class AlunoFaltas
        Public Property IdentificadorVisual As Integer
        Public Property IdAluno As Integer
        Public Property Processo As Integer
        Public Property Nome As String
        Public Property NomeReduzido As String
        Public Property Ordem As Integer
        Public Property IdDisciplina As Integer
        Public Property NomeDisciplina As String
        Public Property Data As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        ''' <summary>
        ''' Set to an empty list by the constructor and replaced with a new list by
        ''' FromDTOAlunoFaltas.
        ''' </summary>
        Public Property Faltas As List(Of Falta)
        Public Property IdFalta As Integer
        Public Property IdSumario As Integer
        Public Property IsEnabled As Boolean
        Public Property DisabledMessage As String
        Public Property Transferido As Boolean
        Public Property EF_EscObrigatoria As Boolean
        Public Property Modalidade As ModalidadeDeEnsino
        Public Property IdMatricula As Integer
        Public Property IdLinhaMatricula As Integer
        Public Property IdModulo As Integer
        Public Property IdTurma As Integer
        Public Property IdTempoLetivo As Integer
        Public Property TipoAtividade As FaltaTipoAtividade
        Public Property IdAtividade As Integer
        Public Property IdAtividadeProfessor As Integer
        ''' <summary>
        ''' Nullable, but ToDTOAlunoFaltas sends 0 to the DTO as Nothing; FromDTOAlunoFaltas never
        ''' fills it.
        ''' </summary>
        Public Property IdMotivo As Integer?

        ''' <summary>
        ''' None of the conversion methods in this class read or write these Efa properties.
        ''' </summary>
        Public Property EfaFalta As Boolean
        Public Property EfaPresenca As String
        Public Property EfaAusencia As String
        Public Property EfaJustificada As Boolean
        Public Property EfaMatriculado As Boolean

        Public Sub New()
            ' Starts Faltas non-null, so the list methods work on a freshly built instance.
            Faltas = New List(Of Falta)
        End Sub

        Public Sub Disable(disabledMsg As String)
            IsEnabled = False
            DisabledMessage = disabledMsg
            ' Disabling carries over to every Falta entry already in the list, not just the record
            ' itself.
            Faltas.ForEach(Sub(x) x.IsEnabled = False)
        End Sub

        Public Sub AddTiposFaltaQueNaoExistam(tiposFalta As List(Of Integer))
            For Each newIdTipoFalta In tiposFalta
                ' Checks against the current list, which includes entries added earlier in this
                ' loop, so repeated input ids are added once. With Faltas holding type 1 and input
                ' {1, 2, 2}, only one type-2 entry is added.
                If Not Faltas.Any(Function(x) x.IdTipoFalta = newIdTipoFalta) Then
                    ' The new entry gets 0 as its id, which ToDTOAlunoFaltas writes back as
                    ' PK_MatriculaFalta.
                    Faltas.Add(New Falta(0, newIdTipoFalta))
                End If
            Next
        End Sub

        Public Function IsJustificavel() As Boolean
            If (Faltas Is Nothing) Then Return False
            ' All returns True on an empty list, so a record with no entries counts as
            ' justifiable. Any entry whose type is not 1 makes it False.
            Return Faltas.All(Function(x) x.IdTipoFalta = 1)
        End Function

        Shared Function FromDTOAlunoFaltas(source As List(Of DALDTOs.DTOAlunoFaltas), forceDisabled As Boolean, disabledMsg As String) As List(Of AlunoFaltas)
            ' Takes the first row's Nome for each FK_Aluno, so a student with several rows gets
            ' one dictionary entry.
            Dim dict = source.GroupBy(Function(x) x.FK_Aluno).ToDictionary(Function(x) x.Key, Function(z) z.First.Nome)
            Dim DictReduzido = (New GLOBAL_.UtilService).ReduzNomesMantendoDiferencasEntreEles(dict)

            ' Looks up each row's shortened name by FK_Aluno, passing Nothing as the fallback
            ' argument.
            Return (From es In source
                    Select AlunoFaltas.FromDTOAlunoFaltas(es, forceDisabled, disabledMsg, DictReduzido.Try(es.FK_Aluno, Nothing))).ToList()
        End Function

        Shared Function FromDTOAlunoFaltas(source As DALDTOs.DTOAlunoFaltas, forceDisabled As Boolean, disabledMsg As String, nomeReduzido As String) As AlunoFaltas
            Dim aFaltas = New AlunoFaltas()
            aFaltas.Data = source.Data
            aFaltas.DisabledMessage = source.DisabledMessage
            ' Only a disabled row whose enrolment situation is "TR" is marked Transferido; an
            ' enabled row never is.
            aFaltas.Transferido = Not source.IsEnabled AndAlso source.AbreviaturaSituacaoMatricula = "TR"
            aFaltas.EF_EscObrigatoria = source.EF_EscObrigatoria
            aFaltas.HoraInicio = source.HoraInicio
            aFaltas.HoraTermo = source.HoraTermo
            aFaltas.IdAluno = source.FK_Aluno
            aFaltas.IdDisciplina = source.FK_Disciplina
            aFaltas.IdFalta = source.IdFalta
            aFaltas.IdLinhaMatricula = source.FK_LinhaMatricula
            aFaltas.IdMatricula = source.FK_Matricula
            aFaltas.IdModulo = source.FK_MatrizModuloVocacional
            aFaltas.IdSumario = source.FK_Sumario
            aFaltas.IdTurma = source.FK_Turma
            aFaltas.IsEnabled = source.IsEnabled
            aFaltas.Modalidade = source.Modalidade
            aFaltas.Nome = source.Nome
            aFaltas.NomeReduzido = nomeReduzido
            aFaltas.Ordem = source.Ordem
            aFaltas.Processo = source.Processo
            aFaltas.IdTempoLetivo = source.FK_TempoLetivo
            aFaltas.TipoAtividade = source.TipoAtividade
            aFaltas.NomeDisciplina = source.NomeDisciplina

            aFaltas.IdAtividade = source.FK_Actividade
            aFaltas.IdAtividadeProfessor = source.FK_ProfessorActividade

            ' Builds new Falta objects from the DTO entries, keeping the ParaApagar flag that
            ' ToDTOAlunoFaltas later writes back.
            aFaltas.Faltas = source.Faltas.Select(Function(f) New Falta(f.PK_MatriculaFalta, f.FK_TipoFalta, f.ParaApagar)).ToList

            ' Applied after the copy, so it replaces the DTO's IsEnabled and DisabledMessage. It
            ' does not call Disable, so the Falta entries are left as built.
            If forceDisabled Then
                aFaltas.IsEnabled = False
                aFaltas.DisabledMessage = disabledMsg
            End If

            Return aFaltas
        End Function

        ''' <summary>
        ''' Each DTO gets the given date, times and teaching-period id, whatever values the models
        ''' held.
        ''' </summary>
        Shared Function ToDTOAlunoFaltas(source As List(Of AlunoFaltas), data As Date, horaInicio As String, horaTermo As String, idTempoLectivoProfissional As Integer) As List(Of DALDTOs.DTOAlunoFaltas)
            Dim listaFaltas As New List(Of DALDTOs.DTOAlunoFaltas)
            For Each f In source
                Dim dto = ToDTOAlunoFaltas(f)
                dto.Data = data
                dto.HoraInicio = horaInicio
                dto.HoraTermo = horaTermo
                dto.FK_TempoLetivo = idTempoLectivoProfissional
                listaFaltas.Add(dto)
            Next

            Return listaFaltas
        End Function

        Shared Function ToDTOAlunoFaltas(source As List(Of AlunoFaltas)) As List(Of DALDTOs.DTOAlunoFaltas)
            Return (From f In source
                    Select ToDTOAlunoFaltas(f)).ToList()
        End Function

        ''' <summary>
        ''' Transferido, NomeReduzido and the Efa properties are not carried into the DTO.
        ''' </summary>
        Shared Function ToDTOAlunoFaltas(source As AlunoFaltas) As DALDTOs.DTOAlunoFaltas
            Dim dtoAF = New DALDTOs.DTOAlunoFaltas()

            dtoAF.Data = source.Data
            dtoAF.DisabledMessage = source.DisabledMessage
            dtoAF.EF_EscObrigatoria = source.EF_EscObrigatoria
            dtoAF.HoraInicio = source.HoraInicio
            dtoAF.HoraTermo = source.HoraTermo
            dtoAF.FK_Aluno = source.IdAluno

            dtoAF.FK_Disciplina = source.IdDisciplina
            dtoAF.IdFalta = source.IdFalta
            dtoAF.FK_LinhaMatricula = source.IdLinhaMatricula
            dtoAF.FK_Matricula = source.IdMatricula
            dtoAF.FK_MatrizModuloVocacional = source.IdModulo
            dtoAF.FK_Sumario = source.IdSumario
            dtoAF.FK_Turma = source.IdTurma

            dtoAF.IsEnabled = source.IsEnabled
            dtoAF.Modalidade = source.Modalidade
            dtoAF.Nome = source.Nome
            dtoAF.Ordem = source.Ordem
            dtoAF.Processo = source.Processo
            dtoAF.FK_TempoLetivo = source.IdTempoLetivo
            dtoAF.TipoAtividade = source.TipoAtividade
            dtoAF.NomeDisciplina = source.NomeDisciplina
            dtoAF.FK_Actividade = source.IdAtividade
            dtoAF.FK_ProfessorActividade = source.IdAtividadeProfessor

            ' An IdMotivo of 0 is stored as Nothing, and any other value is passed through
            ' unchanged.
            dtoAF.IdMotivoFJ = If(source.IdMotivo <> 0, source.IdMotivo, Nothing)

            ' Maps each entry back with its Id as PK_MatriculaFalta, so entries created by
            ' AddTiposFaltaQueNaoExistam go out with 0.
            dtoAF.Faltas = source.Faltas.Select(Function(f) New DALDTOs.DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = f.Id, .FK_TipoFalta = f.IdTipoFalta, .ParaApagar = f.ParaApagar}).ToList()

            Return dtoAF
        End Function

    End Class

End Namespace
