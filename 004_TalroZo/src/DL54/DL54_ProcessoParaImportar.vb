' Bundles what importing one process needs: the simple process record, the student's class data
' and the student's name. All three are supplied through the single constructor.
Namespace DL54
    Public Class DL54_ProcessoParaImportar

         ''' <summary>
         ''' Backing fields are private. The public properties read and write them without checks,
         ''' so Nothing is stored as-is when passed.
         ''' </summary>
         Private _Processo As DL54_ProcessoSimples
        Public Property Processo() As DL54_ProcessoSimples
            Get
                Return Me._Processo
            End Get
            Set(value As DL54_ProcessoSimples)
                Me._Processo = value
            End Set
        End Property

         Private _DadosTurma As DL54_Turma
        Public Property DadosTurma() As DL54_Turma
            Get
                Return Me._DadosTurma
            End Get
            Set(value As DL54_Turma)
                Me._DadosTurma = value
            End Set
        End Property

         Private _NomeAluno As String
        Public Property NomeAluno() As String
            Get
                Return Me._NomeAluno
            End Get
            Set(value As String)
                Me._NomeAluno = value
            End Set
        End Property

         ''' <summary>
         ''' Assignments go through the property setters rather than the fields, so anything the
         ''' setters do also runs at construction.
         ''' </summary>
         Public Sub New(processo As DL54_ProcessoSimples, dadosTurma As DL54_Turma, nomeAluno As String)
            Me.Processo = processo
            Me.DadosTurma = dadosTurma
            Me.NomeAluno = nomeAluno
        End Sub

    End Class
End Namespace
