' Describes a teacher's subject offering in a class together with the joint-lesson groups it
' belongs to. One constructor takes a dictionary of groups and a school key. The other describes a
' single group row: it sets PK_GrupoAulasConjuntas and Grupo and starts with an empty dictionary,
' leaving Fk_Escola at zero. GrupoTexto turns the dictionary's values into one comma-separated
' string.
Namespace DALDTOs
    Partial Public Class DTOGrupoAulasConjuntas
        Private _FK_OfertaProfessor As Integer
        Private _PK_Turma As Integer
        Private _Designacao As String
        Private _PK_Disciplina As Integer
        Private _NomeExtenso As String
        Private _Fk_Escola As Integer
        Private _Fk_Ano As Integer

        Private _Grupos As Dictionary(Of Integer, Integer) 'pk Grupo, disciplina opcional

        Public Property FK_OfertaProfessor As Integer
            Get
                Return _FK_OfertaProfessor
            End Get
            Set(value As Integer)
                _FK_OfertaProfessor = value
            End Set
        End Property

        Public Property PK_Turma() As Integer
            Get
                Return _PK_Turma
            End Get
            Set(ByVal value As Integer)
                _PK_Turma = value
            End Set
        End Property

        Public Property Designacao() As String
            Get
                Return _Designacao
            End Get
            Set(ByVal value As String)
                _Designacao = value
            End Set
        End Property

        Public Property PK_Disciplina() As Integer
            Get
                Return _PK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _PK_Disciplina = value
            End Set
        End Property

        Public Property NomeExtenso() As String
            Get
                Return _NomeExtenso
            End Get
            Set(ByVal value As String)
                _NomeExtenso = value
            End Set
        End Property

        Public Property Fk_Escola As Integer
            Get
                Return _Fk_Escola
            End Get
            Set(value As Integer)
                _Fk_Escola = value
            End Set
        End Property

        Public Property Fk_Ano As Integer
            Get
                Return _Fk_Ano
            End Get
            Set(value As Integer)
                _Fk_Ano = value
            End Set
        End Property

        Public Property Grupos As Dictionary(Of Integer, Integer)
            Get
                Return _Grupos
            End Get
            Set(value As Dictionary(Of Integer, Integer))
                _Grupos = value
            End Set
        End Property

        ''' <summary>
        ''' Joins only the dictionary's values, not its keys. With Grupos holding 7→2 and 9→4 it
        ''' returns "2, 4"; with an empty dictionary the join gives "" and the property returns "0".
        ''' The dictionary must not be Nothing, because reading Values on it would throw.
        ''' </summary>
        Public ReadOnly Property GrupoTexto As String
            Get
                Dim param As String = Trim(String.Join(", ", _Grupos.Values))

                If param = "" Then
                    param = "0"
                End If

                Return param

            End Get
        End Property

        ''' <summary>
        ''' Keeps the caller's dictionary by reference, so GrupoTexto reflects later changes to it.
        ''' This constructor leaves PK_GrupoAulasConjuntas and Grupo at zero.
        ''' </summary>
        Public Sub New(fkOfertaProfessor As Integer, grupos As Dictionary(Of Integer, Integer), pkTurma As Integer, designacaoTurma As String, _
                       pkDisciplina As Integer, disciplina As String, fkEscola As Integer, fkAno As Integer)

            _FK_OfertaProfessor = fkOfertaProfessor
            _Grupos = grupos
            _PK_Turma = pkTurma
            _Designacao = designacaoTurma
            _PK_Disciplina = pkDisciplina
            _NomeExtenso = disciplina
            _Fk_Escola = fkEscola
            _Fk_Ano = fkAno
        End Sub

        ''' <summary>
        ''' Auto-properties set only by the second constructor; they sit beside the manually backed
        ''' properties of the same class.
        ''' </summary>
        Public Property PK_GrupoAulasConjuntas As Integer
        Public Property Grupo As Integer

        ''' <summary>One teacher's subject of a class in one group of joint lessons (GrupoAulasConjunta).</summary>
        Public Sub New(pkGrupoAulasConjuntas As Integer, fkOfertaProfessor As Integer, grupo As Integer, pkTurma As Integer, designacaoTurma As String,
                       pkDisciplina As Integer, disciplina As String, fkAno As Integer)
            Me.PK_GrupoAulasConjuntas = pkGrupoAulasConjuntas
            _FK_OfertaProfessor = fkOfertaProfessor
            Me.Grupo = grupo
            ' Starting with an empty dictionary keeps GrupoTexto usable and makes it return "0"
            ' for objects built here.
            _Grupos = New Dictionary(Of Integer, Integer)
            _PK_Turma = pkTurma
            _Designacao = designacaoTurma
            _PK_Disciplina = pkDisciplina
            _NomeExtenso = disciplina
            _Fk_Ano = fkAno
        End Sub

    End Class
End Namespace
