' Holds one row read during an import: its source line number, the student data, an import status
' and an error text, and formats them into a one-line result message.
Namespace EnsinoBasico.Importacao.QUALATIA.DTO



    Public Class RegistoImportacao
        Public Property Numero As Integer
        Public Property Dados As Aluno
        Public Property Estado As Identificacao.Status
        Public Property Erro As String

        ''' <summary>
        ''' A new record starts as PorImportar with an empty error, so it counts as pending until
        ''' the import sets a status.
        ''' </summary>
        Public Sub New(Numero As Integer, dados As Aluno)
            Me.Numero = Numero
            Me.Dados = dados
            Estado = Identificacao.Status.PorImportar
            Erro = ""
        End Sub

        ''' <summary>
        ''' PorImportar has no case here, so it yields only the prefix and any error text. For
        ''' example, Numero 7 with status Erro and text "x" gives "Linha nº 7: ERRO: x". Trim drops
        ''' the trailing space when there is no error text.
        ''' </summary>
        Public Function GetStatusPrettyPrint() As String
            Dim s = ""
            Select Case Estado
                Case Identificacao.Status.Importado
                    s = "Importado. "
                Case Identificacao.Status.NaoImportado
                    s = "Não importado. "
                Case Identificacao.Status.AlunoJaExiste
                    s = "O aluno já existe. "
                Case Identificacao.Status.Erro
                    s = "ERRO: "
            End Select
            If (Not String.IsNullOrWhiteSpace(Erro)) Then
                s &= Erro
            End If
            Return "Linha nº " & Numero.ToString() & ": " & s.Trim()
        End Function

    End Class

End Namespace
