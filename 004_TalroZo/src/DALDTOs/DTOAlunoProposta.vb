' Holds eight values for one record in private fields behind explicit properties. The getters and
' setters only read and write their own field, with no checks or conversions. FK_NotaProposta and
' NotaProposta are stored independently, so nothing in this class keeps the Integer key and the
' String text in step.
Namespace DALDTOs

    Public Class DTOAlunoProposta

        ''' <summary>
        ''' Parameters appear in the same order as the properties, and each one is assigned straight
        ''' to its backing field, bypassing the setters, so setter logic would not run during
        ''' construction.
        ''' </summary>
        Public Sub New(ByVal numeroOrdem As Integer, ByVal processo As Integer, ByVal nomeAluno As String, ByVal pkLinhaMatriculaNota As Integer, ByVal fkLinhaMatricula As Integer, ByVal fkNotaProposta As Integer, ByVal notaProposta As String, ByVal fkSituacaoLinhaMatricula As Integer)
            Me._NumeroOrdem = numeroOrdem
            Me._Processo = processo
            Me._NomeAluno = nomeAluno
            Me._PK_LinhaMatriculaNota = pkLinhaMatriculaNota
            Me._FK_LinhaMatricula = fkLinhaMatricula
            Me._FK_NotaProposta = fkNotaProposta
            Me._NotaProposta = notaProposta
            Me._FK_SituacaoLinhaMatricula = fkSituacaoLinhaMatricula

        End Sub

        ''' <summary>
        ''' NumeroOrdem is stored as given, and the class never numbers or sorts entries itself.
        ''' </summary>
        Public Property NumeroOrdem As Integer
            Get
                Return _NumeroOrdem
            End Get
            Set(value As Integer)
                _NumeroOrdem = value
            End Set
        End Property
        Public Property Processo As Integer
            Get
                Return _Processo
            End Get
            Set(value As Integer)
                _Processo = value
            End Set
        End Property
        Public Property NomeAluno As String
            Get
                Return _NomeAluno
            End Get
            Set(value As String)
                _NomeAluno = value
            End Set
        End Property
        Public Property PK_LinhaMatriculaNota As Integer
            Get
                Return _PK_LinhaMatriculaNota
            End Get
            Set(value As Integer)
                _PK_LinhaMatriculaNota = value
            End Set
        End Property
        Public Property FK_LinhaMatricula As Integer
            Get
                Return _FK_LinhaMatricula
            End Get
            Set(value As Integer)
                _FK_LinhaMatricula = value
            End Set
        End Property
        Public Property FK_NotaProposta As Integer
            Get
                Return _FK_NotaProposta
            End Get
            Set(value As Integer)
                _FK_NotaProposta = value
            End Set
        End Property

        ''' <summary>
        ''' Text companion to FK_NotaProposta, and the class never derives either one from the
        ''' other.
        ''' </summary>
        Public Property NotaProposta As String
            Get
                Return _NotaProposta
            End Get
            Set(value As String)
                _NotaProposta = value
            End Set
        End Property
        ''' <summary>
        ''' Integer key carried alongside FK_LinhaMatricula, and no relation between the two is
        ''' enforced here.
        ''' </summary>
        Public Property FK_SituacaoLinhaMatricula As Integer
            Get
                Return _FK_SituacaoLinhaMatricula
            End Get
            Set(value As Integer)
                _FK_SituacaoLinhaMatricula = value
            End Set
        End Property
        ''' <summary>
        ''' Backing fields start at 0 or Nothing, and the constructor overwrites every one of them
        ''' with its argument.
        ''' </summary>
        Private _NumeroOrdem As Integer
        Private _Processo As Integer
        Private _NomeAluno As String
        Private _PK_LinhaMatriculaNota As Integer
        Private _FK_LinhaMatricula As Integer
        Private _FK_NotaProposta As Integer
        Private _NotaProposta As String
        Private _FK_SituacaoLinhaMatricula As Integer
    End Class

End Namespace
