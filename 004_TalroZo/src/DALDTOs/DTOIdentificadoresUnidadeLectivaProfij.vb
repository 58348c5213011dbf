' Carries the IDs and names of one class, subject, turn and year combination, plus text and key
' lists that callers grow one entry at a time. ConstroiTexto appends a "year / class / subject"
' label to Texto. AddIDOfertaTurno and AddPkTurma collect keys into lists that exist only after
' their first Add. Texto and DaTexto read the same field, so text set through either the property
' or ConstroiTexto shows through both.
Namespace DALDTOs
Public Class DTOIdentificadoresUnidadeLectivaProfij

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
    Private _EModulo As Boolean

    Public Property EModulo() As Boolean
        Get
            Return _EModulo
        End Get
        Set(ByVal value As Boolean)
            _EModulo = value
        End Set
    End Property

    Public Property ID_Turma() As Integer
        Get
            Return _ID_Turma
        End Get
        Set(ByVal value As Integer)
            _ID_Turma = value
        End Set
    End Property

    Public Property Designacao_Turma() As String
        Get
            Return _Designacao_Turma
        End Get
        Set(ByVal value As String)
            _Designacao_Turma = value
        End Set
    End Property

    Public Property ID_Disciplina() As Integer
        Get
            Return _ID_Disciplina
        End Get
        Set(ByVal value As Integer)
            _ID_Disciplina = value
        End Set
    End Property

    Public Property Designacao_Disciplina() As String
        Get
            Return _Designacao_Disciplina
        End Get
        Set(ByVal value As String)
            _Designacao_Disciplina = value
        End Set
    End Property

    Public Property ID_OfertaTurno() As Integer
        Get
            Return _ID_OfertaTurno
        End Get
        Set(ByVal value As Integer)
            _ID_OfertaTurno = value
        End Set
    End Property

    Public Property Numero_Turno() As Integer
        Get
            Return _Numero_Turno
        End Get
        Set(ByVal value As Integer)
            _Numero_Turno = value
        End Set
    End Property

    Public Property ID_Ano() As Integer
        Get
            Return _ID_Ano
        End Get
        Set(ByVal value As Integer)
            _ID_Ano = value
        End Set
    End Property


    Public Property Designacao_Ano() As String
        Get
            Return _Designacao_Ano
        End Get
        Set(ByVal value As String)
            _Designacao_Ano = value
        End Set
    End Property

    Public Property Grupo() As Integer
        Get
            Return _Grupo
        End Get
        Set(ByVal value As Integer)
            _Grupo = value
        End Set
    End Property


    Public Property Aula_Conjunta() As Boolean
        Get
            Return _Aula_Conjunta
        End Get
        Set(ByVal value As Boolean)
            _Aula_Conjunta = value
        End Set
    End Property

    Public Property FK_GrupoOpcaoDisciplinar() As Integer
        Get
            Return _FK_GrupoOpcaoDisciplinar
        End Get
        Set(ByVal value As Integer)
            _FK_GrupoOpcaoDisciplinar = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments are positional and stored without checks. Texto and both lists are not set here,
    ''' so they stay Nothing until filled.
    ''' </summary>
    Public Sub New(IDTurma As Integer, DesignacaoTurma As String, IDDisciplina As Integer, DesignacaoDisciplina As String, IDOfertaTurno As Integer, NumeroTurno As Integer, _
                   IDAno As Integer, DesignacaoAno As String, Grupo As Integer, AulaConjunta As Boolean, fkGrupoOpcaoDisciplinar As Integer, eModulo As Boolean)
        Me._ID_Turma = IDTurma
        Me._Designacao_Turma = DesignacaoTurma
        Me._ID_Disciplina = IDDisciplina
        Me._Designacao_Disciplina = DesignacaoDisciplina
        Me._ID_OfertaTurno = IDOfertaTurno
        Me._Numero_Turno = NumeroTurno
        Me._ID_Ano = IDAno
        Me._Designacao_Ano = DesignacaoAno
        Me._Grupo = Grupo
        Me._Aula_Conjunta = AulaConjunta
        Me._FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me._EModulo = eModulo
    End Sub

    ''' <summary>
    ''' Private wrapper over the same list that AddIDOfertaTurno fills; other code reads it through
    ''' DaIdsOfertaTurno.
    ''' </summary>
    Private Property IDsOfertaTurno() As List(Of Integer)
        Get
            Return _IDsOfertaTurno
        End Get
        Set(ByVal value As List(Of Integer))
            _IDsOfertaTurno = value
        End Set
    End Property

    Private _Texto As String
    Public Property Texto() As String
        Get
            Return _Texto
        End Get
        Set(ByVal value As String)
            _Texto = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only access to the same field as Texto, so it reflects every change made through Texto
    ''' or ConstroiTexto.
    ''' </summary>
    Public ReadOnly Property DaTexto() As String
        Get
            Return _Texto
        End Get
    End Property

    Private _IDsOfertaTurno As List(Of Integer)

    ''' <summary>
    ''' The first call sets Texto to the label, and later calls append " + " and the new label. For
    ''' example, "10 / A / Mat" and then "10 / B / Fis" give "10 / A / Mat + 10 / B / Fis".
    ''' </summary>
    Public Sub ConstroiTexto(NomeAno As String, NomeTurma As String, NomeDisciplina As String)
        Dim txtAux As String = NomeAno + " / " + NomeTurma + " / " + NomeDisciplina
        ' In Visual Basic a Nothing string compares equal to "", so both Nothing and empty text
        ' take the Else branch and start a fresh label.
        If _Texto <> "" And _Texto IsNot Nothing Then
            _Texto += " + " + txtAux
        Else
            _Texto = txtAux
        End If
    End Sub

    ''' <summary>
    ''' Creates the list on first use, then appends to it. Duplicates are kept, so adding 5 twice
    ''' gives two entries.
    ''' </summary>
    Public Sub AddIDOfertaTurno(IDOfertaTurno As Integer)
        If _IDsOfertaTurno Is Nothing Then _IDsOfertaTurno = New List(Of Integer)
        _IDsOfertaTurno.Add(IDOfertaTurno)
    End Sub

    ''' <summary>
    ''' Returns the internal list itself, not a copy, so changes made by the caller alter this
    ''' object. It is Nothing if AddIDOfertaTurno was never called.
    ''' </summary>
    Public ReadOnly Property DaIdsOfertaTurno() As List(Of Integer)
        Get
            Return _IDsOfertaTurno
        End Get
    End Property

    Private _Pks_Turmas As List(Of Integer)
    ''' <summary>
    ''' Also the internal list rather than a copy, and Nothing until AddPkTurma first runs.
    ''' </summary>
    Public ReadOnly Property Pks_Turmas() As List(Of Integer)
        Get
            Return _Pks_Turmas
        End Get
    End Property

    ''' <summary>
    ''' Creates the list lazily on first use, then appends without removing duplicates.
    ''' </summary>
    Public Sub AddPkTurma(pkTurma As Integer)
        If _Pks_Turmas Is Nothing Then _Pks_Turmas = New List(Of Integer)
        _Pks_Turmas.Add(pkTurma)
    End Sub


End Class
End Namespace
