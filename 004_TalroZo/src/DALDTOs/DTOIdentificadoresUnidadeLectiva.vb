' Carries the identifiers and display names of one teaching unit: class, subject, shift offer,
' year, group, a curricular-matrix key and two joint-lesson flags. All of these are set in one
' constructor call and can be changed through plain properties. After construction the object also
' builds up state. ConstroiTexto appends year/class/subject labels into one combined text, while
' AddIDOfertaTurno and AddPkTurma append keys to lists that start as Nothing. Callers read the
' results back through Texto or DaTexto, DaIdsOfertaTurno and Pks_Turmas once the adding calls are
' done.
Namespace DALDTOs
    Public Class DTOIdentificadoresUnidadeLectiva

        ''' <summary>
        ''' Copies each argument into its backing field by position, with no checks. A swapped pair
        ''' of the same type, such as IDTurma and IDDisciplina, still compiles and lands in the
        ''' wrong property. The combined text and both key lists are not touched here.
        ''' </summary>
        Public Sub New(IDTurma As Integer, DesignacaoTurma As String, IDDisciplina As Integer, DesignacaoDisciplina As String, IDOfertaTurno As Integer, NumeroTurno As Integer,
                       IDAno As Integer, DesignacaoAno As String, Grupo As Integer, AulaConjunta As Boolean, fkGrupoOpcaoDisciplinar As Integer,
                       pkMatrizCurricular As Integer, turmadumaaulaconjunta As Boolean)
            _ID_Turma = IDTurma
            _Designacao_Turma = DesignacaoTurma
            _ID_Disciplina = IDDisciplina
            _Designacao_Disciplina = DesignacaoDisciplina
            _ID_OfertaTurno = IDOfertaTurno
            _Numero_Turno = NumeroTurno
            _ID_Ano = IDAno
            _Designacao_Ano = DesignacaoAno
            _Grupo = Grupo
            _Aula_Conjunta = AulaConjunta
            _FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            _PK_MatrizCurricular = pkMatrizCurricular
            _TurmaDumaAulaConjunta = turmadumaaulaconjunta
        End Sub

#Region "Propriedades"
        Private _ID_Turma As Integer
        Private _Designacao_Turma As String
        Private _ID_Disciplina As Integer
        Private _Designacao_Disciplina As String
        Private _ID_OfertaTurno As Integer
        Private _Numero_Turno As Integer
        Private _ID_Ano As Integer
        Private _Designacao_Ano As String
        Private _Grupo As Integer
        Private _Aula_Conjunta As Boolean
        Private _FK_GrupoOpcaoDisciplinar As Integer
        Private _PK_MatrizCurricular As Integer
        Private _TurmaDumaAulaConjunta As Boolean

        Public Property ID_Turma As Integer
            Get
                Return _ID_Turma
            End Get
            Set(value As Integer)
                _ID_Turma = value
            End Set
        End Property
        Public Property Designacao_Turma As String
            Get
                Return _Designacao_Turma
            End Get
            Set(value As String)
                _Designacao_Turma = value
            End Set
        End Property
        Public Property ID_Disciplina As Integer
            Get
                Return _ID_Disciplina
            End Get
            Set(value As Integer)
                _ID_Disciplina = value
            End Set
        End Property
        Public Property Designacao_Disciplina As String
            Get
                Return _Designacao_Disciplina
            End Get
            Set(value As String)
                _Designacao_Disciplina = value
            End Set
        End Property
        Public Property ID_OfertaTurno As Integer
            Get
                Return _ID_OfertaTurno
            End Get
            Set(value As Integer)
                _ID_OfertaTurno = value
            End Set
        End Property
        Public Property Numero_Turno As Integer
            Get
                Return _Numero_Turno
            End Get
            Set(value As Integer)
                _Numero_Turno = value
            End Set
        End Property
        Public Property ID_Ano As Integer
            Get
                Return _ID_Ano
            End Get
            Set(value As Integer)
                _ID_Ano = value
            End Set
        End Property
        Public Property Designacao_Ano As String
            Get
                Return _Designacao_Ano
            End Get
            Set(value As String)
                _Designacao_Ano = value
            End Set
        End Property
        Public Property Grupo As Integer
            Get
                Return _Grupo
            End Get
            Set(value As Integer)
                _Grupo = value
            End Set
        End Property
        Public Property Aula_Conjunta As Boolean
            Get
                Return _Aula_Conjunta
            End Get
            Set(value As Boolean)
                _Aula_Conjunta = value
            End Set
        End Property
        Public Property FK_GrupoOpcaoDisciplinar As Integer
            Get
                Return _FK_GrupoOpcaoDisciplinar
            End Get
            Set(value As Integer)
                _FK_GrupoOpcaoDisciplinar = value
            End Set
        End Property
        Public Property PK_MatrizCurricular As Integer
            Get
                Return _PK_MatrizCurricular
            End Get
            Set(value As Integer)
                _PK_MatrizCurricular = value
            End Set
        End Property
        Public Property TurmaDumaAulaConjunta As Boolean
            Get
                Return _TurmaDumaAulaConjunta
            End Get
            Set(value As Boolean)
                _TurmaDumaAulaConjunta = value
            End Set
        End Property
#End Region


#Region "Override ToSrting"
#Region "Privadas"
        ''' <summary>
        ''' Private auto-property whose implicit backing field _IDsOfertaTurno is the list that
        ''' AddIDOfertaTurno and DaIdsOfertaTurno use directly.
        ''' </summary>
        Private Property IDsOfertaTurno As List(Of Integer)


#End Region
        ''' <summary>
        ''' Auto-property whose implicit backing field _Texto is also what DaTexto returns and
        ''' ConstroiTexto builds. Setting Texto therefore replaces the accumulated text, and the
        ''' next ConstroiTexto call appends to the new value.
        ''' </summary>
        Public Property Texto As String
        Public ReadOnly Property DaTexto As String
            Get
                Return _Texto
            End Get
        End Property
        ''' <summary>
        ''' Joins the three names as "Ano / Turma / Disciplina" and either starts the text or
        ''' appends the new segment after " + ". A first call with ("7", "A", "Math") gives "7 / A /
        ''' Math". A second call with ("8", "B", "Art") makes it "7 / A / Math + 8 / B / Art".
        ''' Repeated names are not filtered out, so they repeat the segment.
        ''' </summary>
        Public Sub ConstroiTexto(NomeAno As String, NomeTurma As String, NomeDisciplina As String)
            Dim novoTexto As String
            novoTexto = NomeAno & " / " & NomeTurma & " / " & NomeDisciplina
            ' A Nothing or empty _Texto goes to the Else branch, so the first segment never gets a
            ' leading separator.
            If _Texto <> "" AndAlso _Texto IsNot Nothing Then
                _Texto += " + " & novoTexto
            Else
                _Texto = novoTexto
            End If
        End Sub
        ''' <summary>
        ''' Creates the list on first use and appends without checking for duplicates. Until the
        ''' first call, DaIdsOfertaTurno returns Nothing rather than an empty list.
        ''' </summary>
        Public Sub AddIDOfertaTurno(IDOfertaTurno As Integer)
            If _IDsOfertaTurno Is Nothing Then _IDsOfertaTurno = New List(Of Integer)
            _IDsOfertaTurno.Add(IDOfertaTurno)
        End Sub
        ''' <summary>
        ''' Returns the internal list itself, so a caller's changes to it show up in this object.
        ''' </summary>
        Public ReadOnly Property DaIdsOfertaTurno As List(Of Integer)
            Get
                Return _IDsOfertaTurno
            End Get
        End Property

#End Region

#Region "Preencher listas de prg cascata"
        Private _Pks_Turmas As List(Of Integer)
        ''' <summary>
        ''' Nothing until the first AddPkTurma call.
        ''' </summary>
        Public ReadOnly Property Pks_Turmas As List(Of Integer) 'pks da turma devido ao groupby
            Get
                Return _Pks_Turmas
            End Get
        End Property

#End Region


        ''' <summary>
        ''' Uses the same lazy pattern as AddIDOfertaTurno. The list is created on the first call,
        ''' and every key is appended in call order, duplicates included.
        ''' </summary>
        Public Sub AddPkTurma(pkTurma As Integer)
            If _Pks_Turmas Is Nothing Then _Pks_Turmas = New List(Of Integer)
            _Pks_Turmas.Add(pkTurma)
        End Sub

    End Class
End Namespace
