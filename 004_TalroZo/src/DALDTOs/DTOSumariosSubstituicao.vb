' Holds one lesson summary recorded during a substitution. It keeps the substituting teacher's
' summary data next to the keys and names of the teacher and discipline that were replaced. The
' single constructor copies each argument straight into an auto-property with no checks. DataTexto
' builds a multi-line display label from those values, formatting both dates with the
' To_ddmmyyyy_ZeroPadded extension from the imported namespace.
Imports MilaLia.Core.Extensions
Namespace DALDTOs

    Public Class DTOSumariosSubstituicao

        Public Property PK_SumarioProfessor As Integer
        Public Property FK_Professor As Integer

        Public Property DataSumario As Date
        Public Property FK_Turma As Integer
        Public Property FK_Disciplina As Integer
        Public Property NumeroSumario As Integer
        Public Property DescricaoSumario As String
        Public Property DataGravacao As Date
        Public Property FK_OfertaTurno As Integer
        Public Property MateriaDaDisciplina As Boolean
        ''' <summary>
        ''' These substitution fields are plain values filled only by the constructor, so nothing
        ''' keeps them consistent with FK_Professor or FK_Disciplina.
        ''' </summary>
        Public Property FK_ProfessorQueFoiSubstituido As Integer
        Public Property Turma As String
        Public Property FK_DisciplinaQueFoiSubstituida As Integer
        Public Property FK_OfertaTurnoDiscSubstituida As Integer
        Public Property Nome_Disciplina As String
        Public Property NomeProfessorSubstituido As String
        Public Property SumarioIntegrado As Boolean
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property CreatedOn As Date
        Public Property AulaConjunta_Key As String

        Public ReadOnly Property DataTexto As String
            Get
                ' Placeholder {1} is reused for every vbCrLf. With HoraInicio "08:30", HoraTermo
                ' "09:20" and NumeroSumario 12, the label is the summary date, then "08:30 -
                ' 09:20", then "Sumário Nº: 12", then a row of asterisks, then the recording date,
                ' each on its own line. String.Format renders a Nothing hour as an empty string.
                Dim res = String.Format("{0}{1}{2} - {3}{1}Sumário Nº: {4}{1}**********{1}{5}",
                                        DataSumario.To_ddmmyyyy_ZeroPadded(),
                                        vbCrLf,
                                        HoraInicio,
                                        HoraTermo,
                                        NumeroSumario,
                                        DataGravacao.To_ddmmyyyy_ZeroPadded())
                Return res

            End Get
        End Property

        ''' <summary>
        ''' Declared after DataTexto but set by the constructor's last argument, fkMatrizModVoc.
        ''' </summary>
        Public Property FK_MatrizModuloVocacional As Integer

        ''' <summary>
        ''' Arguments are positional and many share a type, so callers must keep the exact order.
        ''' For example, FKProfessorSubstituto lands in FK_ProfessorQueFoiSubstituido, AnoTurma in
        ''' Turma and aulaconjunta in AulaConjunta_Key.
        ''' </summary>
        Public Sub New(PKSumarioProfessor As Integer, FKProfessor As Integer, Data As Date, FKTurma As Integer, FKDisciplina As Integer, NumSumario As Integer, TextoSumario As String, GravacaoSumario As Date, FKOfertaTurno As Integer, MateriaSumarioDaDisciplina As Boolean, FKProfessorSubstituto As Integer, AnoTurma As String, FKDisciplinaSubstDada As Integer, FKOfertaTurnoDiscSubstituida As Integer, NomeDisciplina As String, nomeProfSubstituido As String, sumarioIntegrado As Boolean, horaInicio As String, horaTermo As String, createdOn As Date, aulaconjunta As String, fkMatrizModVoc As Integer)
            Me.FK_MatrizModuloVocacional = fkMatrizModVoc
            Me.PK_SumarioProfessor = PKSumarioProfessor
            Me.FK_Professor = FKProfessor
            Me.DataSumario = Data
            Me.FK_Turma = FKTurma
            Me.FK_Disciplina = FKDisciplina
            Me.NumeroSumario = NumSumario
            Me.DescricaoSumario = TextoSumario
            Me.DataGravacao = GravacaoSumario
            Me.FK_OfertaTurno = FKOfertaTurno
            Me.MateriaDaDisciplina = MateriaSumarioDaDisciplina
            Me.FK_ProfessorQueFoiSubstituido = FKProfessorSubstituto
            Me.Turma = AnoTurma
            Me.FK_DisciplinaQueFoiSubstituida = FKDisciplinaSubstDada
            Me.FK_OfertaTurnoDiscSubstituida = FKOfertaTurnoDiscSubstituida
            Me.Nome_Disciplina = NomeDisciplina
            Me.NomeProfessorSubstituido = nomeProfSubstituido
            Me.SumarioIntegrado = sumarioIntegrado
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.CreatedOn = createdOn
            Me.AulaConjunta_Key = aulaconjunta
        End Sub

    End Class


End Namespace
