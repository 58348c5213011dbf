' Holds one teacher row: tax number, teacher id, name, regular flag and an application id, plus an
' optional link to one block restriction. The constructor fills only the five scalar fields, and
' Clone copies only those five.
Namespace DALDTOs
Public Class DTOProfessoresBasicoEProfissional
    Private _ContribuinteProfessor As Integer
    Private _FK_Professor As Integer
    Private _Nome As String
    Private _FK_ProfessorAplicacao As Integer
    Private _Regular As Boolean
    ''' <summary>
    ''' Not set by the constructor, so it stays Nothing until it is assigned through
    ''' RestricaoProfessorBloco; readers must check for Nothing first.
    ''' </summary>
    Private _RestricaoProfessorBloco As DTOProfessoresRestricoesBlocos

    Public Property RestricaoProfessorBloco() As DTOProfessoresRestricoesBlocos
        Get
            Return _RestricaoProfessorBloco
        End Get
        Set(value As DTOProfessoresRestricoesBlocos)
            _RestricaoProfessorBloco = value
        End Set
    End Property

    Public Property FK_ProfessorAplicacao() As Integer
        Get
            Return _FK_ProfessorAplicacao
        End Get
        Set(value As Integer)
            _FK_ProfessorAplicacao = value
        End Set
    End Property

    Public Property FK_Professor() As Integer
        Get
            Return _FK_Professor
        End Get
        Set(value As Integer)
            _FK_Professor = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(value As String)
            _Nome = value
        End Set
    End Property

    Public Property Regular() As Boolean
        Get
            Return _Regular
        End Get
        Set(value As Boolean)
            _Regular = value
        End Set
    End Property

    Public Property ContribuinteProfessor() As Integer
        Get
            Return _ContribuinteProfessor
        End Get
        Set(value As Integer)
            _ContribuinteProfessor = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter order (contribuinte, fkProfessor, isRegular, nomeProfessor,
    ''' fkProfessorAplicacao) differs from the field order. contribuinte, fkProfessor and
    ''' fkProfessorAplicacao are all Integers, so swapping them compiles and stores the wrong ids.
    ''' </summary>
    Public Sub New(contribuinte As Integer, fkProfessor As Integer, isRegular As Boolean, nomeProfessor As String, fkProfessorAplicacao As Integer)
        Me._ContribuinteProfessor = contribuinte
        Me._Regular = isRegular
        Me._FK_Professor = fkProfessor
        Me._Nome = nomeProfessor
        Me._FK_ProfessorAplicacao = fkProfessorAplicacao
    End Sub


    ''' <summary>
    ''' Builds a new instance from the five scalar fields only, so the copy's
    ''' RestricaoProfessorBloco is Nothing even when the original has one. To keep the link, assign
    ''' it again on the copy, for example with the restriction's own Clone.
    ''' </summary>
    Public Function Clone() As DTOProfessoresBasicoEProfissional
        Return New DTOProfessoresBasicoEProfissional(Me._ContribuinteProfessor, Me._FK_Professor, Me._Regular, Me._Nome, Me._FK_ProfessorAplicacao)
    End Function
End Class
End Namespace
