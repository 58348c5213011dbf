' Carries one row of an absence grid for a subject. The row holds the subject name and enrolment
' situation, twelve per-period values Tempo1 to Tempo12 with twelve matching period keys PK_Tempo1
' to PK_Tempo12, a set of absence counters, the subject, enrolment line and training component
' ids, and a group text. A single thirty-nine-argument constructor fills every field in argument
' order, and the read/write properties let callers read or change any value afterwards. The class
' computes nothing: totals, the meaning of a period value and any link between the counters and
' the twelve slots are left to the code that builds and reads the row.
Namespace DALDTOs
Public Class DTOFaltasAlunoDirectorTurma
    ''' <summary>
    ''' Subject name as text. IDDisciplina further down holds an id, and nothing here checks that
    ''' the two refer to the same subject.
    ''' </summary>
    Private _Disciplina As String
    Public Property Disciplina() As String
        Get
            Return _Disciplina
        End Get
        Set(ByVal value As String)
            _Disciplina = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the constructor's SituacaoMatricula argument, so the property name and the
    ''' argument name differ. Search for both when tracing where the value comes from.
    ''' </summary>
    Private _SitDisciplina As String
    Public Property SitDisciplina() As String
        Get
            Return _SitDisciplina
        End Get
        Set(ByVal value As String)
            _SitDisciplina = value
        End Set
    End Property

    ''' <summary>
    ''' Tempo1 to Tempo12 are twelve fixed slots rather than an array, so there is no indexer and a
    ''' loop must name each property in turn. A thirteenth period would need a new field, a new
    ''' property and a new constructor argument. Slot n pairs by number with the PK_Tempo key of the
    ''' same number below.
    ''' </summary>
    Private _Tempo1 As Integer
    Public Property Tempo1() As Integer
        Get
            Return _Tempo1
        End Get
        Set(ByVal value As Integer)
            _Tempo1 = value
        End Set
    End Property

    Private _Tempo2 As Integer
    Public Property Tempo2() As Integer
        Get
            Return _Tempo2
        End Get
        Set(ByVal value As Integer)
            _Tempo2 = value
        End Set
    End Property

    Private _Tempo3 As Integer
    Public Property Tempo3() As Integer
        Get
            Return _Tempo3
        End Get
        Set(ByVal value As Integer)
            _Tempo3 = value
        End Set
    End Property

    Private _Tempo4 As Integer
    Public Property Tempo4() As Integer
        Get
            Return _Tempo4
        End Get
        Set(ByVal value As Integer)
            _Tempo4 = value
        End Set
    End Property

    Private _Tempo5 As Integer
    Public Property Tempo5() As Integer
        Get
            Return _Tempo5
        End Get
        Set(ByVal value As Integer)
            _Tempo5 = value
        End Set
    End Property

    Private _Tempo6 As Integer
    Public Property Tempo6() As Integer
        Get
            Return _Tempo6
        End Get
        Set(ByVal value As Integer)
            _Tempo6 = value
        End Set
    End Property

    Private _Tempo7 As Integer
    Public Property Tempo7() As Integer
        Get
            Return _Tempo7
        End Get
        Set(ByVal value As Integer)
            _Tempo7 = value
        End Set
    End Property

    Private _Tempo8 As Integer
    Public Property Tempo8() As Integer
        Get
            Return _Tempo8
        End Get
        Set(ByVal value As Integer)
            _Tempo8 = value
        End Set
    End Property

    Private _Tempo9 As Integer
    Public Property Tempo9() As Integer
        Get
            Return _Tempo9
        End Get
        Set(ByVal value As Integer)
            _Tempo9 = value
        End Set
    End Property

    Private _Tempo10 As Integer
    Public Property Tempo10() As Integer
        Get
            Return _Tempo10
        End Get
        Set(ByVal value As Integer)
            _Tempo10 = value
        End Set
    End Property

    Private _Tempo11 As Integer
    Public Property Tempo11() As Integer
        Get
            Return _Tempo11
        End Get
        Set(ByVal value As Integer)
            _Tempo11 = value
        End Set
    End Property

    Private _Tempo12 As Integer
    Public Property Tempo12() As Integer
        Get
            Return _Tempo12
        End Get
        Set(ByVal value As Integer)
            _Tempo12 = value
        End Set
    End Property

    ''' <summary>
    ''' FaltaI, FaltaJ, FaltaD and FaltaM are independent Integer counters taken from the TipoFalta
    ''' arguments. Nothing here sums them or derives them from the twelve Tempo slots, so a total
    ''' such as 2 + 1 + 0 + 0 = 3 must be computed by the caller.
    ''' </summary>
    Private _FaltaI As Integer
    Public Property FaltaI() As Integer
        Get
            Return _FaltaI
        End Get
        Set(ByVal value As Integer)
            _FaltaI = value
        End Set
    End Property

    Private _FaltaJ As Integer
    Public Property FaltaJ() As Integer
        Get
            Return _FaltaJ
        End Get
        Set(ByVal value As Integer)
            _FaltaJ = value
        End Set
    End Property

    Private _FaltaD As Integer
    Public Property FaltaD() As Integer
        Get
            Return _FaltaD
        End Get
        Set(ByVal value As Integer)
            _FaltaD = value
        End Set
    End Property

    Private _FaltaM As Integer
    Public Property FaltaM() As Integer
        Get
            Return _FaltaM
        End Get
        Set(ByVal value As Integer)
            _FaltaM = value
        End Set
    End Property

    ''' <summary>
    ''' Falta_Pontualidade also sits between the FaltaM and FaltaMi arguments in the constructor's
    ''' list. Its position there must be kept when counters are added or removed.
    ''' </summary>
    Private _Falta_Pontualidade As Integer
    Public Property Falta_Pontualidade() As Integer
        Get
            Return _Falta_Pontualidade
        End Get
        Set(ByVal value As Integer)
            _Falta_Pontualidade = value
        End Set
    End Property

    ''' <summary>
    ''' FaltaMi and FaltaMx follow the same rules as the other counters: any Integer is accepted,
    ''' including negatives, with no link to the other fields.
    ''' </summary>
    Private _FaltaMi As Integer
    Public Property FaltaMi() As Integer
        Get
            Return _FaltaMi
        End Get
        Set(ByVal value As Integer)
            _FaltaMi = value
        End Set
    End Property

    Private _FaltaMx As Integer
    Public Property FaltaMx() As Integer
        Get
            Return _FaltaMx
        End Get
        Set(ByVal value As Integer)
            _FaltaMx = value
        End Set
    End Property

    ''' <summary>
    ''' Faltas_RecuperaI and Faltas_RecuperaJ are kept apart from FaltaI and FaltaJ, and the class
    ''' does not subtract one from the other. A net figure such as 5 − 2 = 3 has to be worked out by
    ''' whoever reads the row.
    ''' </summary>
    Private _Faltas_RecuperaI As Integer
    Public Property Faltas_RecuperaI() As Integer
        Get
            Return _Faltas_RecuperaI
        End Get
        Set(ByVal value As Integer)
            _Faltas_RecuperaI = value
        End Set
    End Property

    Private _Faltas_RecuperaJ As Integer
    Public Property Faltas_RecuperaJ() As Integer
        Get
            Return _Faltas_RecuperaJ
        End Get
        Set(ByVal value As Integer)
            _Faltas_RecuperaJ = value
        End Set
    End Property

    ''' <summary>
    ''' PK_Tempo1 to PK_Tempo12 are the keys paired with Tempo1 to Tempo12. Both groups must be
    ''' numbered the same way, because the shared number is the only link between a slot's value and
    ''' its key.
    ''' </summary>
    Private _PK_Tempo1 As Integer
    Public Property PK_Tempo1() As Integer
        Get
            Return _PK_Tempo1
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo1 = value
        End Set
    End Property

    Private _PK_Tempo2 As Integer
    Public Property PK_Tempo2() As Integer
        Get
            Return _PK_Tempo2
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo2 = value
        End Set
    End Property

    Private _PK_Tempo3 As Integer
    Public Property PK_Tempo3() As Integer
        Get
            Return _PK_Tempo3
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo3 = value
        End Set
    End Property

    Private _PK_Tempo4 As Integer
    Public Property PK_Tempo4() As Integer
        Get
            Return _PK_Tempo4
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo4 = value
        End Set
    End Property

    Private _PK_Tempo5 As Integer
    Public Property PK_Tempo5() As Integer
        Get
            Return _PK_Tempo5
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo5 = value
        End Set
    End Property

    Private _PK_Tempo6 As Integer
    Public Property PK_Tempo6() As Integer
        Get
            Return _PK_Tempo6
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo6 = value
        End Set
    End Property

    Private _PK_Tempo7 As Integer
    Public Property PK_Tempo7() As Integer
        Get
            Return _PK_Tempo7
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo7 = value
        End Set
    End Property

    Private _PK_Tempo8 As Integer
    Public Property PK_Tempo8() As Integer
        Get
            Return _PK_Tempo8
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo8 = value
        End Set
    End Property

    Private _PK_Tempo9 As Integer
    Public Property PK_Tempo9() As Integer
        Get
            Return _PK_Tempo9
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo9 = value
        End Set
    End Property

    Private _PK_Tempo10 As Integer
    Public Property PK_Tempo10() As Integer
        Get
            Return _PK_Tempo10
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo10 = value
        End Set
    End Property

    Private _PK_Tempo11 As Integer
    Public Property PK_Tempo11() As Integer
        Get
            Return _PK_Tempo11
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo11 = value
        End Set
    End Property

    ''' <summary>
    ''' PK_Tempo12 closes the key group. Adding a thirteenth slot means extending both groups and
    ''' the constructor together.
    ''' </summary>
    Private _PK_Tempo12 As Integer
    Public Property PK_Tempo12() As Integer
        Get
            Return _PK_Tempo12
        End Get
        Set(ByVal value As Integer)
            _PK_Tempo12 = value
        End Set
    End Property
    ''' <summary>
    ''' Filled from PKDisciplina, as IDLinhaMatricula is filled from PKLinhaMatricula: the
    ''' constructor's PK names become ID names here.
    ''' </summary>
    Private _IDDisciplina As Integer
    Public Property IDDisciplina() As Integer
        Get
            Return _IDDisciplina
        End Get
        Set(ByVal value As Integer)
            _IDDisciplina = value
        End Set
    End Property

    Private _IDLinhaMatricula As Integer
    Public Property IDLinhaMatricula() As Integer
        Get
            Return _IDLinhaMatricula
        End Get
        Set(ByVal value As Integer)
            _IDLinhaMatricula = value
        End Set
    End Property

    ''' <summary>
    ''' Comes from the argument IDComponenteFormacao and, like the other ids, is stored without
    ''' checks.
    ''' </summary>
    Private _ID_ComponenteFormacao As Integer
    Public Property ID_ComponenteFormacao() As Integer
        Get
            Return _ID_ComponenteFormacao
        End Get
        Set(ByVal value As Integer)
            _ID_ComponenteFormacao = value
        End Set
    End Property

    ''' <summary>
    ''' The group text is exposed as the property _GrupoFaltaApoio over the field __GrupoFaltaApoio,
    ''' so the leading underscore is part of the public name.
    ''' </summary>
    Private __GrupoFaltaApoio As String
    Public Property _GrupoFaltaApoio() As String
        Get
            Return __GrupoFaltaApoio
        End Get
        Set(ByVal value As String)
            __GrupoFaltaApoio = value
        End Set
    End Property

    ''' <summary>
    ''' All thirty-nine arguments are positional, and thirty-six of them are Integer. Swapping T3
    ''' and PKT3, for instance, still compiles and stores the key as the period value. Keep callers
    ''' in exactly this order: name, situation, T1–T12, the seven counters, the two Recupera counts,
    ''' PKT1–PKT12, the ids, then the group text.
    ''' </summary>
    Public Sub New(
                    ByVal NomeDisciplina As String,
                    ByVal SituacaoMatricula As String,
                    ByVal T1 As Integer,
                    ByVal T2 As Integer,
                    ByVal T3 As Integer,
                    ByVal T4 As Integer,
                    ByVal T5 As Integer,
                    ByVal T6 As Integer,
                    ByVal T7 As Integer,
                    ByVal T8 As Integer,
                    ByVal T9 As Integer,
                    ByVal T10 As Integer,
                    ByVal T11 As Integer,
                    ByVal T12 As Integer,
                    ByVal TipoFaltaI As Integer,
                    ByVal TipoFaltaJ As Integer,
                    ByVal TipoFaltaD As Integer,
                    ByVal TipoFaltaM As Integer,
                    ByVal FaltaPontualidade As Integer,
                    ByVal TipoFaltaMi As Integer,
                    ByVal TipoFaltaMx As Integer,
                    ByVal FaltasRecuperaI As Integer,
                    ByVal FaltasRecuperaJ As Integer,
                    ByVal PKT1 As Integer,
                    ByVal PKT2 As Integer,
                    ByVal PKT3 As Integer,
                    ByVal PKT4 As Integer,
                    ByVal PKT5 As Integer,
                    ByVal PKT6 As Integer,
                    ByVal PKT7 As Integer,
                    ByVal PKT8 As Integer,
                    ByVal PKT9 As Integer,
                    ByVal PKT10 As Integer,
                    ByVal PKT11 As Integer,
                    ByVal PKT12 As Integer,
                    ByVal PKDisciplina As Integer,
                    ByVal PKLinhaMatricula As Integer,
                   ByVal IDComponenteFormacao As Integer,
                    ByVal GrupoFaltaApoio As String
                   )
        _Disciplina = NomeDisciplina
        _SitDisciplina = SituacaoMatricula
        ' Values are copied straight into fields in argument order, so Tempo3 receives T3 and no
        ' range check is applied.
        _Tempo1 = T1
        _Tempo2 = T2
        _Tempo3 = T3
        _Tempo4 = T4
        _Tempo5 = T5
        _Tempo6 = T6
        _Tempo7 = T7
        _Tempo8 = T8
        _Tempo9 = T9
        _Tempo10 = T10
        _Tempo11 = T11
        _Tempo12 = T12

        ' Counters are stored as given. A row built with TipoFaltaI = 4 reports FaltaI = 4
        ' whatever the Tempo slots hold.
        _FaltaI = TipoFaltaI
        _FaltaJ = TipoFaltaJ
        _FaltaD = TipoFaltaD
        _FaltaM = TipoFaltaM

        _Falta_Pontualidade = FaltaPontualidade

        _FaltaMi = TipoFaltaMi
        _FaltaMx = TipoFaltaMx

        _Faltas_RecuperaI = FaltasRecuperaI
        _Faltas_RecuperaJ = FaltasRecuperaJ

        ' Key fields mirror the value fields by number, so PK_Tempo3 receives PKT3 and sits beside
        ' Tempo3.
        _PK_Tempo1 = PKT1
        _PK_Tempo2 = PKT2
        _PK_Tempo3 = PKT3
        _PK_Tempo4 = PKT4
        _PK_Tempo5 = PKT5
        _PK_Tempo6 = PKT6
        _PK_Tempo7 = PKT7
        _PK_Tempo8 = PKT8
        _PK_Tempo9 = PKT9
        _PK_Tempo10 = PKT10
        _PK_Tempo11 = PKT11
        _PK_Tempo12 = PKT12

        _IDDisciplina = PKDisciplina
        _IDLinhaMatricula = PKLinhaMatricula

        _ID_ComponenteFormacao = IDComponenteFormacao

        ' Assigns through the _GrupoFaltaApoio property setter rather than the field, which stores
        ' the same value in __GrupoFaltaApoio.
        _GrupoFaltaApoio = GrupoFaltaApoio
    End Sub

End Class
End Namespace
