''' <summary>
''' Holds the data printed on a pupil's certificate: the pupil's name, two parentage fields, birth
''' date and home municipality and parish, plus the school's name and location, completion date,
''' sheet, book year and a possibility field. The constructor copies each of its thirteen arguments
''' straight into the matching property. The properties keep public setters, so values can still
''' change after construction. The completion date is nullable and can stay unset, while the birth
''' date always holds a value.
''' </summary>
Public Class CertificadoInfoAluno


    Public Property Aluno As String
    Public Property Filiacao1 As String
    Public Property Filiacao2 As String
    Public Property DataNascimento As DateTime
    Public Property Concelho As String
    Public Property Fregesia As String
    Public Property NomeEscola As String
    Public Property ConcelhoEscola As String
    Public Property FregesiaEscola As String
    Public Property DataConclusao As Nullable(Of DateTime)
    Public Property Folha As String
    Public Property AnoLivro As String
    Public Property Possibilidade As String

    ''' <summary>
    ''' Arguments are positional and mostly strings, so swapping two of them at a call site compiles
    ''' without error and silently fills the wrong fields.
    ''' </summary>
    Sub New(ByVal aluno As String, ByVal filiacao1 As String, ByVal filiacao2 As String, ByVal dataNascimento As DateTime, ByVal concelho As String, ByVal fregesia As String, ByVal nomeEscola As String, ByVal concelhoEscola As String, ByVal fregesiaEscola As String, ByVal dataConclusao As Nullable(Of DateTime), ByVal folha As String, ByVal anoLivro As String, ByVal possiblidade As String)

        Me.Aluno = aluno
        Me.Filiacao1 = filiacao1
        Me.Filiacao2 = filiacao2
        Me.DataNascimento = dataNascimento
        Me.Concelho = concelho
        Me.Fregesia = fregesia
        Me.NomeEscola = nomeEscola
        Me.ConcelhoEscola = concelhoEscola
        Me.FregesiaEscola = fregesiaEscola
        Me.DataConclusao = dataConclusao
        Me.Folha = folha
        Me.AnoLivro = anoLivro
        Me.Possibilidade = possiblidade
    End Sub

End Class
