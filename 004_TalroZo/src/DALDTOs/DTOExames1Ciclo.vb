' Holds one exam registration row: table key, school, school year, student key, process number,
' student name, a pass flag and the exam date.
Imports System.Runtime.CompilerServices

Namespace DALDTOs
Public Class DTOExames1Ciclo

        ''' <summary>
        ''' Copies each argument into its auto-property. DataExame stays a String and is never
        ''' parsed, so whatever format the caller supplies is kept as it is.
        ''' </summary>
        Public Sub New(PKRegistoExames1Ciclo As Integer, FKEscola As Integer, AnoLectivo as Integer, FKAluno As Integer, NumeroProcesso As Integer, NomeAluno As String, NotaAprovado as Boolean, DataExame As String)
            PK_RegistoExames1Ciclo = PKRegistoExames1Ciclo
            FK_Escola = FKEscola
            Ano_Lectivo = AnoLectivo
            FK_Aluno = FKAluno
            Numero_Processo = NumeroProcesso
            Nome_Aluno = NomeAluno
            Nota_Aprovado = NotaAprovado
            Data_Exame = DataExame
        End Sub

        ''' <summary>
        ''' Pk da tabela
        ''' </summary>
        Public Property PK_RegistoExames1Ciclo as Integer
        Public Property FK_Escola As Integer
        Public Property Ano_Lectivo As Integer
        Public Property FK_Aluno as Integer
        Public Property Numero_Processo as Integer
        Public Property Nome_Aluno as String
        Public Property Nota_Aprovado as Boolean
        Public Property Data_Exame as String
    End Class
End Namespace
