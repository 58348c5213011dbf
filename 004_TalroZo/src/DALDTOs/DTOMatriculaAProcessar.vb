Imports TalroZo.Consulta

Namespace DALDTOs
''' <summary>
''' Data class para manipular matriculas por processar
''' </summary>
Public Class DTOMatriculaAProcessar
    Public Property PKAluno As Integer
    Public Property AnoActual As Integer
    Public Property TurmaActual As String
    Public Property NumeroProcesso As Integer
    ''' <summary>
    ''' Preenchido apenas para alunos com menos de 16 anos, indica o ID de cartao de cidadao do aluno. Para alunos maiores de 16 anos
    ''' contem o ID do encarregado de educacao
    ''' </summary>
    Public Property DocumentoID As String
    Public Property NomeAluno As String
    Public Property Transita As Integer
    Public Property Media As Double
    Public Property LEI As Integer
    Public Property LEII As Integer
    Public Property Oferta As Integer
    Public Property RM As EMRStatus
    Public Property Freguesia As Integer
    Public Property NomeFreguesia As String
    Public Property AnoFuturo As Integer
    Public Property TurmaFutura As Integer
    Public Property FKEncarregadoEducacao As Integer
    Public Property MatElectronica As Boolean
    ''' <summary>
    ''' Identifica que o aluno pediu reaprovacao de matricula em outra escola
    ''' </summary>
    Public Property MudarEscola As Boolean
    ''' <summary>
    ''' Contem a descricao textual da reprovacao recebida (Ensino Regular)
    ''' </summary>
    Public Property EMRDesc As String
    Public Property DataSubmissao As Date
    Public Property DataUltimaSubmissao As Date
    Public Property pkMatriculaFutura As Integer
    Public Property IdOfertaComplementar As Integer
    ''' <summary>
    ''' Contem a designacao de Disciplinas a Averbar (Ensino Recorrente)
    ''' </summary>
    Public Property Averbamento As String
    ''' <summary>
    ''' Contem a lista de Escolas Pretendidas para Mudança de Matrículas
    ''' </summary>
    Public Property EscolasPretendidasMudanca As New List(Of String)
    Public Property Observacoes As String

    ''' <summary>
    ''' There is no parameterless constructor, so every one of these values must be supplied. The
    ''' two dates come last in the signature but are assigned first, which does not change the
    ''' result.
    ''' </summary>
    Sub New(PKAluno As Integer, _
            AnoActual As Integer, _
            TurmaActual As String, _
            NumeroProcesso As Integer, _
            DocumentoID As String, _
            NomeAluno As String, _
            Transita As Integer, _
            media As Double, _
            LEI As Integer, _
            LEII As Integer, _
            Oferta As Integer, _
            RM As EMRStatus, _
            Freguesia As Integer, _
            NomeFreguesia As String, _
            AnoFuturo As Integer, _
            TurmaFutura As Integer, _
            FKEncarregadoEducacao As Integer, _
            MatElectronica As Boolean, _
            MudarEscola As Boolean, _
            EMRDesc As String, _
            pkMatriculaFutura As Integer, _
            idofertacomplementar As Integer, _
            averbamento As String, _
            escolasPretendidasMudanca As List(Of String), _
            obs As String, _
            datasubmissao As Date, _
            lastsubmissao As Date)

        Me.DataUltimaSubmissao = lastsubmissao
        Me.DataSubmissao = datasubmissao
        Me.Observacoes = obs
        ' VB names are case-insensitive, so these parameters hide the properties of the same name.
        ' Me. makes each line assign the property rather than the parameter to itself.
        Me.PKAluno = PKAluno
        Me.AnoActual = AnoActual
        Me.TurmaActual = TurmaActual
        Me.NumeroProcesso = NumeroProcesso
        Me.DocumentoID = DocumentoID
        Me.NomeAluno = NomeAluno
        Me.Transita = Transita
        ' Assigned from the lowercase media parameter; the property keeps the Double as passed,
        ' with no rounding.
        Me.Media = media
        Me.LEI = LEI
        Me.LEII = LEII
        Me.Oferta = Oferta
        Me.Freguesia = Freguesia
        Me.NomeFreguesia = NomeFreguesia
        Me.AnoFuturo = AnoFuturo
        Me.TurmaFutura = TurmaFutura
        Me.FKEncarregadoEducacao = FKEncarregadoEducacao
        Me.MatElectronica = MatElectronica
        Me.RM = RM
        Me.MudarEscola = MudarEscola
        Me.EMRDesc = EMRDesc
        Me.pkMatriculaFutura = pkMatriculaFutura
        Me.IdOfertaComplementar = idofertacomplementar
        Me.Averbamento = averbamento
        ' The caller's list is stored as is, replacing the empty list from the property
        ' initializer. Later changes to that list show here, and passing Nothing leaves the
        ' property Nothing.
        Me.EscolasPretendidasMudanca = escolasPretendidasMudanca
    End Sub
End Class

End Namespace
