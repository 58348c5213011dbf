Namespace DALDTOs

    ''' <summary>
    ''' Shared data for one student's absence at one date and time in a subject. Faltas starts as an
    ''' empty list for each instance and holds one entry per absence type.
    ''' </summary>
    Public Class DTOAlunoFaltasBase
        ''' <summary>
        ''' Fk aluno a que se refere a falta (tabela Matricula)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Aluno As Integer
        ''' <summary>
        ''' Processo do aluno
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Processo As Integer
        ''' <summary>
        ''' Nome do aluno
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Nome As String
        ''' <summary>
        ''' Fk da situação da matricula que o aluno tem(pode não estar no domínio dos utilizadores)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_SituacaoMatricula As Integer
        ''' <summary>
        ''' Abreviatura da situação da matricula que o aluno tem
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AbreviaturaSituacaoMatricula As String
        ''' <summary>
        ''' Data da situação matricula
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataSituacaoMatricula As Date
        ''' <summary>
        ''' Fk da situação da matrícula à disciplina 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_SituacaoDisciplina As Integer
        ''' <summary>
        ''' Abreviatura da situação da matrícula à disciplina
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AbreviaturaSituacaoDisciplina As String
        ''' <summary>
        ''' Data da situação da matrícula à disciplina
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataSituacaoDisciplina As Date
        ''' <summary>
        ''' Ordem da disciplina
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Ordem As Integer
        ''' <summary>
        ''' Fk da disciplina
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Disciplina As Integer
        ''' <summary>
        ''' Nome da disciplina
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property NomeDisciplina As String
        ''' <summary>
        ''' Data da falta
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Data As Date
        ''' <summary>
        ''' Horáro de inicio
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HoraInicio As String
        ''' <summary>
        ''' Horário de Termino
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HoraTermo As String
        ''' <summary>
        ''' Data de nascimento
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DataNascimento As Date
        ''' <summary>
        ''' Lista com faltas com pk para nao recriar e novas
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Faltas As New List(Of DTOFalta)
        ''' <summary>
        ''' opção interface PK do registo a que esta falta se refere
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IdFalta As Integer

        ''' <summary>
        ''' IsEnabled and DisabledMessage hold the enabled state and its message for this absence.
        ''' </summary>
        Public Property IsEnabled As Boolean
        Public Property DisabledMessage As String

        Public Property EF_EscObrigatoria As Boolean

        Public Property Modalidade As ModalidadeDeEnsino

        Public Property FK_Sumario As Integer
        Public Property FK_TempoLetivo As Integer
        Public Property Terminado As Boolean

        ''' <summary>
        ''' No check for an entry with the same key or type, so calling this twice adds two entries
        ''' and both are then marked or recovered together.
        ''' </summary>
        Public Sub AddFalta(pkMatriculaFalta As Integer, fkTipoFalta As Integer)
            Faltas.Add(New DTOFalta() With {.PK_MatriculaFalta = pkMatriculaFalta, .FK_TipoFalta = fkTipoFalta})
        End Sub
        ''' <summary>
        ''' Checks every entry of the type, including ones already marked for deletion, so a deleted
        ''' type can still be recovered. Gives False when no entry of the type was ever added.
        ''' </summary>
        Public Function CanGetItBack(pkTipoFalta As Integer) As Boolean
            Return Faltas.Exists(Function(x) x.FK_TipoFalta = pkTipoFalta)
        End Function
        ''' <summary>
        ''' Sets the flag on every entry of the type; pass False to recover them. A type with no
        ''' entries is left as is, and recovering type 0 has no effect because its entries always
        ''' read as deleted.
        ''' </summary>
        Public Sub MarkAsDeleted(pkTipoFalta As Integer, Optional delete As Boolean = True)
            For Each item In Faltas.Where(Function(x) x.FK_TipoFalta = pkTipoFalta)
                item.ParaApagar = delete
            Next
        End Sub
        ''' <summary>
        ''' Only entries not marked for deletion count, so entries with FK_TipoFalta 0 never count
        ''' and an empty list gives False.
        ''' </summary>
        Public Function HasFaltas() As Boolean
            Return Faltas.Exists(Function(x) x.ParaApagar = False)
        End Function

        ''' <summary>
        ''' One absence of a given type held by the student; ParaApagar marks it for removal instead
        ''' of taking it out of the list.
        ''' </summary>
        Public Class DTOFalta
            Public Property PK_MatriculaFalta As Integer
            Public Property FK_TipoFalta As Integer
            Private _ParaApagar As Boolean = False
            ''' <summary>
            ''' An entry with FK_TipoFalta 0 always reads as marked for deletion, whatever was last
            ''' assigned.
            ''' </summary>
            Public Property ParaApagar As Boolean
                Get
                    ' Reading this flag with FK_TipoFalta 0 writes True into the field, so the
                    ' entry then stays marked for deletion even if it is later set to False or
                    ' given a type.
                    If FK_TipoFalta = 0 Then
                        _ParaApagar = True
                    End If

                    Return _ParaApagar
                End Get
                Set(value As Boolean)
                    _ParaApagar = value
                End Set
            End Property

        End Class
    End Class

    ''' <summary>
    ''' Adds enrolment, class and activity keys to the base absence data.
    ''' </summary>
    Public Class DTOAlunoFaltas
        Inherits DTOAlunoFaltasBase

        ''' <summary>
        ''' fk da matricula
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Matricula As Integer

        ''' <summary>
        ''' fk da linhamatricula
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_LinhaMatricula As Integer
        ''' <summary>
        ''' fk da matriz vocacional se o módulo não for vocacional escrever 0
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_MatrizModuloVocacional As Integer
        ''' <summary>
        ''' fk da turma
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Turma As Integer
        ''' <summary>
        ''' fk do id do motivo de falta justificada
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IdMotivoFJ As Nullable(Of Integer)
        ''' <summary>
        ''' Tipo de atividade
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property TipoAtividade As FaltaTipoAtividade
        ''' <summary>
        ''' Pk do sumário associado
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_Actividade As Integer
        ''' <summary>
        ''' pk do professor da actividade
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_ProfessorActividade As Integer
        ''' <summary>
        ''' Pk da oferta turno associado
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property FK_OfertaTurno As Integer
        ''' <summary>
        ''' Nome da Turma
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Turma As String
        ''' <summary>
        ''' Grau
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Grau As String
        ''' <summary>
        ''' Attendance record linked to this absence; it can be Nothing, and ApagaPresenca then does
        ''' nothing.
        ''' </summary>
        Public Property Presenca As DTOSumarioPresenca
        ''' <summary>
        ''' pk da turma
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property pk_turma As Integer


        ''' <summary>
        ''' Leaves every property at its default; Faltas is still a new empty list.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="pkAluno"></param>
        ''' <param name="processoAluno"></param>
        ''' <param name="nomeAluno"></param>
        ''' <param name="pkMatricula"></param>
        ''' <param name="fkSituacaoMatricula"></param>
        ''' <param name="abrevSituacaoMatricula"></param>
        ''' <param name="dtSituacaoMatricula"></param>
        ''' <param name="fkSituacaoDisciplina"></param>
        ''' <param name="abrevSituacaoDisciplina"></param>
        ''' <param name="ordemDisciplina"></param>
        ''' <param name="fkDisciplina"></param>
        ''' <param name="fkLinhaMatricula"></param>
        ''' <param name="dataFalta"></param>
        ''' <param name="horaInicioFalta"></param>
        ''' <param name="horaTermoFalta"></param>
        ''' <param name="fkMatrizModuloVocacional"></param>
        ''' <param name="fkTurma"></param>
        ''' <param name="nomeTurma"></param>
        ''' <param name="grauTurma"></param>
        ''' <remarks></remarks>
        Public Sub New(pkAluno As Integer, processoAluno As Integer, nomeAluno As String, pkMatricula As Integer, fkSituacaoMatricula As Integer,
                      abrevSituacaoMatricula As String, dtSituacaoMatricula As Date, fkSituacaoDisciplina As Integer,
                      abrevSituacaoDisciplina As String, ordemDisciplina As Integer, fkDisciplina As Integer, fkLinhaMatricula As Integer,
                      dataFalta As Date, horaInicioFalta As String, horaTermoFalta As String, fkMatrizModuloVocacional As Integer, fkTurma As Integer, Optional nomeTurma As String = "", Optional grauTurma As String = "")
            FK_Aluno = pkAluno
            Me.Processo = processoAluno
            Nome = nomeAluno
            FK_Matricula = pkMatricula
            FK_SituacaoMatricula = fkSituacaoMatricula
            AbreviaturaSituacaoMatricula = abrevSituacaoMatricula
            DataSituacaoMatricula = dtSituacaoMatricula
            FK_SituacaoDisciplina = fkSituacaoDisciplina
            AbreviaturaSituacaoDisciplina = abrevSituacaoDisciplina
            Me.Ordem = ordemDisciplina
            FK_Disciplina = fkDisciplina
            FK_LinhaMatricula = fkLinhaMatricula
            Me.Data = dataFalta
            HoraInicio = horaInicioFalta
            HoraTermo = horaTermoFalta
            FK_MatrizModuloVocacional = fkMatrizModuloVocacional
            FK_Turma = fkTurma
            ' Class name and degree default to empty strings when the caller leaves them out.
            Me.Turma = nomeTurma
            Me.Grau = grauTurma
            ' pk_turma and FK_Turma both take fkTurma, so the two start out equal; change both if
            ' the class changes.
            Me.pk_turma = fkTurma
        End Sub


        ''' <summary>
        ''' Marca como apagar ou não
        ''' </summary>
        ''' <param name="apaga"></param>
        ''' <remarks></remarks>
        Public Sub ApagaPresenca(apaga As Boolean)
            ' Does nothing when no attendance record is linked, so the delete flag is only kept
            ' while Presenca is set.
            If Me.Presenca IsNot Nothing Then
                Me.Presenca.Apagar = apaga
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Absence in a support session, tied to a summary through FK_Sumario.
    ''' </summary>
    Public Class DTOAlunoFaltasApoio
        Inherits DTOAlunoFaltas

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only student, subject, date, summary, enrolment status, times and Terminado.
        ''' FK_Matricula, FK_Turma, Processo and the other fields keep their defaults, such as 0 or
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal FKAluno As Integer, ByVal NomeAluno As String, ByVal FKDisciplina As Integer, ByVal DataFalta As Date, ByVal FKSumarioApoio As Integer, ByVal fkSituacaoDaMatricula As Integer, ByVal situacaoDaMatricula As String, ByVal horaInicioApoio As String, ByVal horaTermoApoio As String, ByVal terminadoApoio As Boolean)
            FK_Aluno = FKAluno
            Nome = NomeAluno
            Me.FK_Disciplina = FKDisciplina
            Me.Data = DataFalta
            FK_Sumario = FKSumarioApoio
            FK_SituacaoMatricula = fkSituacaoDaMatricula
            AbreviaturaSituacaoMatricula = situacaoDaMatricula
            HoraInicio = horaInicioApoio
            HoraTermo = horaTermoApoio
            Me.Terminado = terminadoApoio
        End Sub
    End Class

End Namespace
