Namespace Importacao.MatriculaElectronica
    Public Class DadosMatriculaImportar
        ''' <summary>
        ''' O tipo de parentesco do educandor (Mae, Pai)
        ''' </summary>
        Public Property IdParentescoEE As Integer

        ''' <summary>
        ''' A descrição do curso em CLOB.
        ''' </summary>
        Public Property NomeCurso As String

        ''' <summary>
        ''' A data de validade do documento de identificação do aluno. Obrigatório para nacionais.
        ''' </summary>
        Public Property DataValidadeDocIdentAluno As String

        ''' <summary>
        ''' Foto da matricula em bytes
        ''' </summary>
        Public Property Foto As Byte()

        ''' <summary>
        ''' Values are stored as given, without checks, so nulls and any date text format reach the
        ''' importer unchanged.
        ''' </summary>
        Sub New(idParentescoEE As Integer, nomeCurso As String, dataValidadeDocIdentAluno As String, foto As Byte())
            Me.IdParentescoEE = idParentescoEE
            Me.NomeCurso = nomeCurso
            Me.DataValidadeDocIdentAluno = dataValidadeDocIdentAluno
            ' Only the array reference is kept, so later changes to the caller's buffer also
            ' change this photo.
            Me.Foto = foto
        End Sub
    End Class
End Namespace
