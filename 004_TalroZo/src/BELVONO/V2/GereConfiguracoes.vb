' Defines simple table-shaped lookup records, each with an integer key marked as primary key, a
' text label limited to 255 characters and an integer Ordem, and three of them also carry a short
' Sigla code. The classes hold no shared state and do not call one another, with one exception:
' D_Naturalidade can be built from a D_Nacionalidade by copying each field across. Five of the
' classes offer a shared GetDefaults function that builds a fresh list of seed rows on every call,
' so a caller may change the returned list or its items without affecting later calls. In those
' seed lists Ordem runs 0 or 1 upward in list order, while the keys may jump or run in a different
' order.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations


Namespace BELVONO.V2

''' <summary>
''' Nationality lookup row whose fields match D_Naturalidade one to one, which is what lets
''' FromNacionalidade copy it without any conversion.
''' </summary>
Public Class D_Nacionalidade
    Private _IdNacionalidade As Int32
    ''' <summary>
    ''' ServiceStack's PrimaryKey attribute marks this property as the record's key when the class
    ''' is mapped to a table, so two rows must not share the same IdNacionalidade.
    ''' </summary>
    <PrimaryKey()> _
    Public Property IdNacionalidade() As Int32
        Get
            Return Me._IdNacionalidade
        End Get
        Set(ByVal value As Int32)
            Me._IdNacionalidade = value
        End Set
    End Property

    Private _Nacionalidade As String
    ''' <summary>
    ''' Declares a maximum of 255 characters for the label, which is the same limit D_Naturalidade
    ''' uses, so a copied value always fits.
    ''' </summary>
    <StringLength(255)> _
    Public Property Nacionalidade() As String
        Get
            Return Me._Nacionalidade
        End Get
        Set(ByVal value As String)
            Me._Nacionalidade = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property

    Private _Sigla As String
    ''' <summary>
    ''' The short code is capped at 5 characters, and D_Naturalidade.Sigla has the same cap, so
    ''' FromNacionalidade never has to shorten it.
    ''' </summary>
    <StringLength(5)> _
    Public Property Sigla() As String
        Get
            Return Me._Sigla
        End Get
        Set(ByVal value As String)
            Me._Sigla = value
        End Set
    End Property
End Class

''' <summary>
''' Place-of-origin lookup row with the same four fields as D_Nacionalidade, plus a shared function
''' that builds one of these rows from a nationality row.
''' </summary>
Public Class D_Naturalidade
    Private _IdNaturalidade As Int32
    ''' <summary>
    ''' The key column for this table; when a row comes from FromNacionalidade it takes the
    ''' nationality's key value, so the two tables end up with matching ids.
    ''' </summary>
    <PrimaryKey()> _
    Public Property IdNaturalidade() As Int32
        Get
            Return Me._IdNaturalidade
        End Get
        Set(ByVal value As Int32)
            Me._IdNaturalidade = value
        End Set
    End Property

    Private _Naturalidade As String
    <StringLength(255)> _
    Public Property Naturalidade() As String
        Get
            Return Me._Naturalidade
        End Get
        Set(ByVal value As String)
            Me._Naturalidade = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property
    Private _Sigla As String
    ''' <summary>
    ''' Same 5-character limit as the nationality code, so values copied across always stay within
    ''' the limit.
    ''' </summary>
    <StringLength(5)> _
    Public Property Sigla() As String
        Get
            Return Me._Sigla
        End Get
        Set(ByVal value As String)
            Me._Sigla = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new D_Naturalidade by copying every field of the given nationality, for example Id
    ''' 7 with Sigla "X" gives a naturalidade with Id 7 and Sigla "X"; passing Nothing raises a
    ''' NullReferenceException on the first field read, and the source object is left unchanged.
    ''' </summary>
    Public Shared Function FromNacionalidade(nacio As D_Nacionalidade) As D_Naturalidade
        Dim nat As New D_Naturalidade
        ' The key is carried over unchanged rather than newly assigned, so saving the result can
        ' clash with an existing naturalidade row that already uses that id.
        nat.IdNaturalidade = nacio.IdNacionalidade
        nat.Naturalidade = nacio.Nacionalidade
        nat.Ordem = nacio.Ordem
        nat.Sigla = nacio.Sigla
        Return nat
    End Function

End Class
''' <summary>
''' Course lookup row with only a key, a label and an ordering value; unlike several neighbouring
''' classes it has no short code and no built-in seed list.
''' </summary>
Public Class D_Curso
    Private _IdCurso As Int32
    <PrimaryKey()> _
    Public Property IdCurso() As Int32
        Get
            Return Me._IdCurso
        End Get
        Set(ByVal value As Int32)
            Me._IdCurso = value
        End Set
    End Property

    Private _Curso As String
    <StringLength(255)> _
    Public Property Curso() As String
        Get
            Return Me._Curso
        End Get
        Set(ByVal value As String)
            Me._Curso = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property
End Class




''' <summary>
''' Profession class lookup row with the same key, label and Ordem shape as D_Curso, and no seed
''' list.
''' </summary>
Public Class D_ClasseProfissao
    Private _IdClasseProfissao As Int32
    <PrimaryKey()> _
    Public Property IdClasseProfissao() As Int32
        Get
            Return Me._IdClasseProfissao
        End Get
        Set(ByVal value As Int32)
            Me._IdClasseProfissao = value
        End Set
    End Property

    Private _ClasseProfissao As String
    <StringLength(255)> _
    Public Property ClasseProfissao() As String
        Get
            Return Me._ClasseProfissao
        End Get
        Set(ByVal value As String)
            Me._ClasseProfissao = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property
End Class
''' <summary>
''' Enrolment status lookup row whose keys come from the SituacaoMatricula enumeration, so the enum
''' and the seed rows in GetDefaults must stay in step.
''' </summary>
Public Class D_Situacao
    Private _IdSituacao As Int32
    <PrimaryKey()> _
    Public Property IdSituacao() As Int32
        Get
            Return Me._IdSituacao
        End Get
        Set(ByVal value As Int32)
            Me._IdSituacao = value
        End Set
    End Property

    Private _Situacao As String
    <StringLength(255)> _
    Public Property Situacao() As String
        Get
            Return Me._Situacao
        End Get
        Set(ByVal value As String)
            Me._Situacao = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property
    Private _Sigla As String
    ''' <summary>
    ''' The status code is limited to 2 characters, which every seed code respects, for example "AM"
    ''' or "X"; a longer code added to GetDefaults would break this limit.
    ''' </summary>
    <StringLength(2)> _
    Public Property Sigla() As String
        Get
            Return Me._Sigla
        End Get
        Set(ByVal value As String)
            Me._Sigla = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a new list of twelve status rows, one for each SituacaoMatricula member used below,
    ''' with Ordem running from 0 to 11 in the order the rows are added.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_Situacao)
        Dim liv As New List(Of D_Situacao)
        ' The first row is a blank entry with an empty label and code and Ordem 0, so a list
        ' sorted by Ordem puts the "no status" choice first.
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Vazia, .Situacao = "", .Sigla = "", .Ordem = 0})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Matriculado, .Situacao = "Matriculado", .Sigla = "X", .Ordem = 1})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.AnuladoMatricula, .Situacao = "Anulou Matricula", .Sigla = "AM", .Ordem = 2})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Transferido, .Situacao = "Transferido", .Sigla = "TR", .Ordem = 3})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.ExcluidoPorFaltas, .Situacao = "Excluido por Faltas", .Sigla = "EF", .Ordem = 4})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.NaoFrequenta, .Situacao = "Não Frequenta", .Sigla = "NF", .Ordem = 5})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.AdmitidoExame, .Situacao = "Admitido a Exame", .Sigla = "AE", .Ordem = 6})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.MudouTurma, .Situacao = "Mudou de Turma", .Sigla = "MT", .Ordem = 7})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Melhoria, .Situacao = "Melhoria", .Sigla = "M", .Ordem = 8})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Assistente, .Situacao = "Assistente", .Sigla = "AS", .Ordem = 9})
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Abandono, .Situacao = "Abandonou", .Sigla = "AB", .Ordem = 10})
        ' The last row is Falecido with code "F"; a new status needs a matching enum member and
        ' the next Ordem value, 12, to keep the sequence unbroken.
        liv.Add(New D_Situacao() With {.IdSituacao = SituacaoMatricula.Falecido, .Situacao = "Falecido", .Sigla = "F", .Ordem = 11})

        Return liv
    End Function
End Class
''' <summary>
''' Lookup row with an integer key, a label and an Ordem, seeded with three lettered grades plus a
''' blank entry.
''' </summary>
Public Class D_ASE
    Private _IdASE As Int32
    <PrimaryKey()> _
    Public Property IdASE() As Int32
        Get
            Return Me._IdASE
        End Get
        Set(ByVal value As Int32)
            Me._IdASE = value
        End Set
    End Property

    Private _ASE As String
    <StringLength(255)> _
    Public Property ASE() As String
        Get
            Return Me._ASE
        End Get
        Set(ByVal value As String)
            Me._ASE = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property

    ''' <summary>
    ''' Builds four rows in which key and Ordem are always equal, from 0 for the blank entry up to 3
    ''' for "C".
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_ASE)
        Dim liv As New List(Of D_ASE)
        liv.Add(New D_ASE() With {.IdASE = 0, .ASE = "", .Ordem = 0})
        liv.Add(New D_ASE() With {.IdASE = 1, .ASE = "A", .Ordem = 1})
        liv.Add(New D_ASE() With {.IdASE = 2, .ASE = "B", .Ordem = 2})
        liv.Add(New D_ASE() With {.IdASE = 3, .ASE = "C", .Ordem = 3})
        Return liv
    End Function
End Class

''' <summary>
''' Kinship lookup row used to record how a person is related to another, seeded by GetDefaults.
''' </summary>
Public Class D_Parentesco
    Private _IdParentesco As Int32
    <PrimaryKey()> _
    Public Property IdParentesco() As Int32
        Get
            Return Me._IdParentesco
        End Get
        Set(ByVal value As Int32)
            Me._IdParentesco = value
        End Set
    End Property

    Private _Parentesco As String
    <StringLength(255)> _
    Public Property Parentesco() As String
        Get
            Return Me._Parentesco
        End Get
        Set(ByVal value As String)
            Me._Parentesco = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property

    ''' <summary>
    ''' Returns twelve rows with Ordem from 0 to 11; the keys match Ordem up to 10, and then the
    ''' catch-all "Outro" jumps to 99.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_Parentesco)
        Dim liv As New List(Of D_Parentesco)
        liv.Add(New D_Parentesco() With {.IdParentesco = 0, .Parentesco = "", .Ordem = 0})
        liv.Add(New D_Parentesco() With {.IdParentesco = 1, .Parentesco = "Pai", .Ordem = 1})
        liv.Add(New D_Parentesco() With {.IdParentesco = 2, .Parentesco = "Mãe", .Ordem = 2})
        liv.Add(New D_Parentesco() With {.IdParentesco = 3, .Parentesco = "Avô", .Ordem = 3})
        liv.Add(New D_Parentesco() With {.IdParentesco = 4, .Parentesco = "Avó", .Ordem = 4})
        liv.Add(New D_Parentesco() With {.IdParentesco = 5, .Parentesco = "Irmão", .Ordem = 5})
        liv.Add(New D_Parentesco() With {.IdParentesco = 6, .Parentesco = "Irmã", .Ordem = 6})
        liv.Add(New D_Parentesco() With {.IdParentesco = 7, .Parentesco = "Tio", .Ordem = 7})
        liv.Add(New D_Parentesco() With {.IdParentesco = 8, .Parentesco = "Tia", .Ordem = 8})
        liv.Add(New D_Parentesco() With {.IdParentesco = 9, .Parentesco = "Próprio", .Ordem = 9})
        liv.Add(New D_Parentesco() With {.IdParentesco = 10, .Parentesco = "Tutor", .Ordem = 10})
        ' Key 99 sits at Ordem 11, so sorting by key and sorting by Ordem give the same order
        ' here, but code that assumes key equals Ordem would get this row wrong.
        liv.Add(New D_Parentesco() With {.IdParentesco = 99, .Parentesco = "Outro", .Ordem = 11})
        Return liv
    End Function

End Class
''' <summary>
''' Academic qualification lookup row whose seed keys do not follow the display order, so lists must
''' be sorted by Ordem rather than by key.
''' </summary>
Public Class D_FormacaoAcademica
    Private _IdFormacaoAcademica As Int32
    <PrimaryKey()> _
    Public Property IdFormacaoAcademica() As Int32
        Get
            Return Me._IdFormacaoAcademica
        End Get
        Set(ByVal value As Int32)
            Me._IdFormacaoAcademica = value
        End Set
    End Property

    Private _FormacaoAcademica As String
    <StringLength(255)> _
    Public Property FormacaoAcademica() As String
        Get
            Return Me._FormacaoAcademica
        End Get
        Set(ByVal value As String)
            Me._FormacaoAcademica = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property
    ''' <summary>
    ''' Returns twelve rows in display order with Ordem from 0 to 11, while the keys run mostly
    ''' downward: "Sem Habilitações" has key 10 and Ordem 0, and "Doutoramento" has key 1 and Ordem
    ''' 8.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_FormacaoAcademica)
        Dim liv As New List(Of D_FormacaoAcademica)
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 10, .FormacaoAcademica = "Sem Habilitações", .Ordem = 0})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 9, .FormacaoAcademica = "Básico (1º ciclo)", .Ordem = 1})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 8, .FormacaoAcademica = "Básico (2º ciclo)", .Ordem = 2})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 7, .FormacaoAcademica = "Básico (3º ciclo)", .Ordem = 3})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 6, .FormacaoAcademica = "Secundário", .Ordem = 4})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 4, .FormacaoAcademica = "Bacharelato", .Ordem = 5})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 3, .FormacaoAcademica = "Licenciatura", .Ordem = 6})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 2, .FormacaoAcademica = "Mestrado", .Ordem = 7})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 1, .FormacaoAcademica = "Doutoramento", .Ordem = 8})
        ' Key 5 is placed after key 1 with Ordem 9, so sorting by key would put "Pós-graduação"
        ' between Bacharelato and Secundário instead of near the end.
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 5, .FormacaoAcademica = "Pós-graduação", .Ordem = 9})
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 99, .FormacaoAcademica = "Outra", .Ordem = 10})
        ' Key 98 comes after key 99 in display order, so the two catch-all rows keep Ordem 10 and
        ' 11 no matter how their keys compare.
        liv.Add(New D_FormacaoAcademica() With {.IdFormacaoAcademica = 98, .FormacaoAcademica = "Formação Desconhecida", .Ordem = 11})

        Return liv
    End Function
End Class
''' <summary>
''' Employment situation lookup row whose seed list, unlike the others here, has no blank key-0 row.
''' </summary>
Public Class D_SituacaoEmprego
    Private _IdSituacaoEmprego As Int32
    <PrimaryKey()> _
    Public Property IdSituacaoEmprego() As Int32
        Get
            Return Me._IdSituacaoEmprego
        End Get
        Set(ByVal value As Int32)
            Me._IdSituacaoEmprego = value
        End Set
    End Property

    Private _SituacaoEmprego As String
    <StringLength(255)> _
    Public Property SituacaoEmprego() As String
        Get
            Return Me._SituacaoEmprego
        End Get
        Set(ByVal value As String)
            Me._SituacaoEmprego = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property
    ''' <summary>
    ''' Returns nine rows whose key equals Ordem, running from 1 to 9; with no row at 0, a default
    ''' Int32 of 0 matches none of these seeds.
    ''' </summary>
    Public Shared Function GetDefaults() As List(Of D_SituacaoEmprego)
        Dim liv As New List(Of D_SituacaoEmprego)
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 1, .SituacaoEmprego = "Trabalhador por conta de outrem", .Ordem = 1})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 2, .SituacaoEmprego = "Trabalhador por conta própria como isolado", .Ordem = 2})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 3, .SituacaoEmprego = "Trabalhador por conta própria como empregador", .Ordem = 3})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 4, .SituacaoEmprego = "Desempregado", .Ordem = 4})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 5, .SituacaoEmprego = "Estudante", .Ordem = 5})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 6, .SituacaoEmprego = "Doméstico", .Ordem = 6})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 7, .SituacaoEmprego = "Reformado", .Ordem = 7})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 8, .SituacaoEmprego = "Situação Desconhecida", .Ordem = 8})
        liv.Add(New D_SituacaoEmprego() With {.IdSituacaoEmprego = 9, .SituacaoEmprego = "Outra", .Ordem = 9})
        Return liv
    End Function

End Class
''' <summary>
''' Municipality lookup row with a key, a label and an Ordem, and no seed list, so its rows come
''' only from elsewhere.
''' </summary>
Public Class D_Concelho
    Private _IdConcelho As Int32
    <PrimaryKey()> _
    Public Property IdConcelho() As Int32
        Get
            Return Me._IdConcelho
        End Get
        Set(ByVal value As Int32)
            Me._IdConcelho = value
        End Set
    End Property

    Private _Concelho As String
    <StringLength(255)> _
    Public Property Concelho() As String
        Get
            Return Me._Concelho
        End Get
        Set(ByVal value As String)
            Me._Concelho = value
        End Set
    End Property
    Private _Ordem As Int32
    Public Property Ordem() As Int32
        Get
            Return Me._Ordem
        End Get
        Set(ByVal value As Int32)
            Me._Ordem = value
        End Set
    End Property

End Class
End Namespace
