' Describes one student's absence record for a lesson summary. It holds the absence row key, the
' enrolment line and student keys, and the student's name, process number and order number. It
' also holds four absence counts: unjustified, justified, material and disciplinary. The
' constructor fills all ten fields in one call, and each property is a plain read/write wrapper
' with no validation.
Namespace DALDTOs
    Public Class DTOFaltasAlunoParaSumario

        ''' <summary>
        ''' Key of the absence row itself, kept apart from _FK_LinhaMatricula, which identifies the
        ''' enrolment line the row belongs to.
        ''' </summary>
        Private _PK_LinhaMatriculaFalta As Integer
        Private _FK_LinhaMatricula As Integer
        Private _FK_Aluno As Integer
        Private _Nome_Aluno As String
        ''' <summary>
        ''' This backing field has no underscore between its two words while its property is
        ''' Numero_Processo, so a search for one name will not find the other.
        ''' </summary>
        Private _NumeroProcesso As Integer
        Private _Numero_Ordem As Integer
        ''' <summary>
        ''' The counts are Integer here, so fractional absence totals cannot be held in this class.
        ''' </summary>
        Private _Falta_Injustificada As Integer
        Private _Falta_Justificada As Integer
        Private _Falta_Material As Integer
        Private _Falta_Disciplinar As Integer


        Public Property PK_LinhaMatriculaFalta() As Integer
            Get
                Return _PK_LinhaMatriculaFalta
            End Get
            Set(ByVal value As Integer)
                _PK_LinhaMatriculaFalta = value
            End Set
        End Property

        Public Property FK_LinhaMatricula() As Integer
            Get
                Return _FK_LinhaMatricula
            End Get
            Set(ByVal value As Integer)
                _FK_LinhaMatricula = value
            End Set
        End Property

        Public Property FK_Aluno() As Integer
            Get
                Return _FK_Aluno
            End Get
            Set(ByVal value As Integer)
                _FK_Aluno = value
            End Set
        End Property

        Public Property Nome_Aluno() As String
            Get
                Return _Nome_Aluno
            End Get
            Set(ByVal value As String)
                _Nome_Aluno = value
            End Set
        End Property

        ''' <summary>
        ''' Declared without empty parentheses and with an implicit ByVal setter, which in VB
        ''' behaves the same as the other properties.
        ''' </summary>
        Public Property Numero_Processo As Integer
            Get
                Return _NumeroProcesso
            End Get
            Set(value As Integer)
                _NumeroProcesso = value
            End Set
        End Property

        Public Property Numero_Ordem As Integer
            Get
                Return _Numero_Ordem
            End Get
            Set(value As Integer)
                _Numero_Ordem = value
            End Set
        End Property


        ''' <summary>
        ''' The four counts are independent; nothing here sums them or requires any of them to be
        ''' non-zero.
        ''' </summary>
        Public Property Falta_Injustificada() As Integer
            Get
                Return _Falta_Injustificada
            End Get
            Set(ByVal value As Integer)
                _Falta_Injustificada = value
            End Set
        End Property

        Public Property Falta_Justificada() As Integer
            Get
                Return _Falta_Justificada
            End Get
            Set(ByVal value As Integer)
                _Falta_Justificada = value
            End Set
        End Property

        Public Property Falta_Material() As Integer
            Get
                Return _Falta_Material
            End Get
            Set(ByVal value As Integer)
                _Falta_Material = value
            End Set
        End Property


        Public Property Falta_Disciplinar() As Integer
            Get
                Return _Falta_Disciplinar
            End Get
            Set(ByVal value As Integer)
                _Falta_Disciplinar = value
            End Set
        End Property

        ''' <summary>
        ''' Arguments are positional: keys first, then name, process number and order number, then
        ''' the counts as unjustified, justified, material and disciplinary. Swapping two Integer
        ''' arguments still compiles and silently puts counts under the wrong labels.
        ''' </summary>
        Public Sub New(ByVal PKLinhaMatriculaFalta As Integer, ByVal FKLinhaMatricula As Integer, ByVal FKAluno As Integer, ByVal NomeAluno As String, ByVal NumeroProcesso As Integer, ByVal NumeroOrdem As Integer, _
                       ByVal FaltaInjustificada As Integer, ByVal FaltaJustificada As Integer, ByVal FaltaMaterial As Integer, ByVal FaltaDisciplinar As Integer)
            _PK_LinhaMatriculaFalta = PKLinhaMatriculaFalta
            _FK_LinhaMatricula = FKLinhaMatricula
            _FK_Aluno = FKAluno
            _Nome_Aluno = NomeAluno
            _NumeroProcesso = NumeroProcesso
            _Numero_Ordem = NumeroOrdem
            _Falta_Injustificada = FaltaInjustificada
            _Falta_Justificada = FaltaJustificada
            _Falta_Material = FaltaMaterial
            _Falta_Disciplinar = FaltaDisciplinar
        End Sub


     End Class
End Namespace
