' Plain data holders for enrollment screens: one row per subject of an enrollment and one row per
' subject of a qualification record, with grades kept as text. Both classes are filled only
' through their constructors, which map positional arguments to properties. Callers must therefore
' pass arguments in the declared order.
Namespace DALDTOs
''' <summary>
''' Row for a subject in an enrollment: subject, group and type keys, situation and class ids,
''' Nota1P to Nota3P, CIF, exam, CFD and Av values as strings, and a Matriculado flag.
''' </summary>
Public Class DTOMatriculaParaMatricula

    Public Property Componente As String
    Public Property Tipo As String
    Public Property IDDisciplina As Integer
    Public Property IDGrupoOpcaoDisciplinar As Integer
    Public Property IDTipoDisciplina As Integer
    Public Property IDSitMatric As Integer
    Public Property IDTurma As Integer
    Public Property Ano As String
    Public Property IDAno As Integer
    Public Property Nota1P As String
    Public Property Nota2P As String
    Public Property Nota3P As String
    Public Property CIF As String
    Public Property Ex1 As String
    Public Property Ex2 As String
    Public Property CFD As String
    Public Property Av As String
    Public Property Matriculado As Boolean

    ''' <summary>
    ''' Some parameter names differ from their properties: Ex1F and Ex2F fill Ex1 and Ex2, and Aval
    ''' fills Av.
    ''' </summary>
    Public Sub New(Componente As String, Tipo As String, IDDisciplina As Integer, IDGrupoOpcaoDisciplinar As Integer, IDTipoDisciplina As Integer, IDSitMatric As Integer, IDTurma As Integer, Ano As String, IDAno As Integer, Nota1P As String, Nota2P As String, Nota3P As String, CIF As String, Ex1F As String, Ex2F As String, CFD As String, Aval As String, Matriculado As Boolean)
        Me.Componente = Componente
        Me.Tipo = Tipo
        Me.IDDisciplina = IDDisciplina
        Me.IDGrupoOpcaoDisciplinar = IDGrupoOpcaoDisciplinar
        Me.IDTipoDisciplina = IDTipoDisciplina
        Me.IDSitMatric = IDSitMatric
        Me.IDTurma = IDTurma
        ' Ano holds the year as text, next to its numeric key IDAno.
        Me.Ano = Ano
        Me.IDAno = IDAno
        Me.Nota1P = Nota1P
        Me.Nota2P = Nota2P
        Me.Nota3P = Nota3P
        Me.CIF = CIF
        Me.Ex1 = Ex1F
        Me.Ex2 = Ex2F
        Me.CFD = CFD
        Me.Av = Aval
        Me.Matriculado = Matriculado
    End Sub

End Class

''' <summary>
''' Row for a subject in a qualification record, holding the Nota10 to Nota12 grades, CIF, exam and
''' final grades and the completion date, all as strings.
''' </summary>
Public Class DTOHabilitacaoParaMatricula

    Public Property Componente As String
    Public Property Tipo As String
    Public Property IDDisciplina As Integer
    Public Property IDGrupoOpcaoDisciplinar As Integer
    Public Property IDTipoDisciplina As Integer
    Public Property IDHabilitacaoNota As Integer
    Public Property NomeDisciplina As String
    Public Property Nota10 As String
    Public Property Nota11 As String
    Public Property Nota12 As String
    Public Property NotaCIF As String
    Public Property NotaExame As String
    Public Property NotaFinal As String
    Public Property DataConclusao As String

    ''' <summary>
    ''' Argument order differs from property order: nomeDisciplina comes last, and idGrupo and
    ''' idTipo fill IDGrupoOpcaoDisciplinar and IDTipoDisciplina.
    ''' </summary>
    Public Sub New(Componente As String, Tipo As String, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idHabilitacaoNota As Integer, nota10ano As String, nota11ano As String, nota12ano As String, cif As String, exame As String, final As String, data As String, nomeDisciplina As String)
        Me.NomeDisciplina = nomeDisciplina
        Me.Componente = Componente
        Me.Tipo = Tipo
        Me.IDDisciplina = idDisciplina
        Me.IDGrupoOpcaoDisciplinar = idGrupo
        Me.IDTipoDisciplina = idTipo
        Me.IDHabilitacaoNota = idHabilitacaoNota
        Me.Nota10 = nota10ano
        Me.Nota11 = nota11ano
        Me.Nota12 = nota12ano
        Me.NotaCIF = cif
        Me.NotaExame = exame
        Me.NotaFinal = final
        Me.DataConclusao = data
    End Sub

End Class
End Namespace
