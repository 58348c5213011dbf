' Carries the full description of a class: keys, course link, naming, start and end as text, and a
' finishing date. It also holds flags for term, financing, export, grouping, consultation, FCT and
' summary validation, plus several codes and levels. All values are auto-implemented properties
' that a 25-argument constructor fills in one pass.
Namespace DALDTOs
Public Class DTOTurma
    Public Property TurmaParaConsulta As Boolean
    Public Property IDTurmaExportacao As Integer
    Public Property AgrupamentoTurma As Boolean
    Public Property ExpTurma As Boolean
    Public Property NomeTurmaSumario As String
    Public Property idEscola As Integer
    Public Property IdMatricula As Integer
    Public Property DataFinalizacaoDeCurso As Date
    Public Property Financiamento As Boolean
    Public Property Pk_Curso As Integer
    Public Property CodigoReferenciaUFCD As Integer
    Public Property NomeTurma As String
    Public Property Pk_Turma As Integer
    Public Property Percurso As String
    Public Property Disciplina As String
    Public Property Designacao As String
    Public Property Inicio As String
    Public Property Fim As String
    Public Property Termo As Boolean
    Public Property Niveis As String
    Public Property CodigoMISI As Integer
    Public Property Fk_DirectorTurma As Integer
    Public Property FCT As Boolean
    Public Property NivelUFCD As Integer
    Public Property ValidarSumarios As Boolean

    ''' <summary>
    ''' Several arguments feed properties with a different name: CodigoUFCD goes to
    ''' CodigoReferenciaUFCD, Codigo_MISI to CodigoMISI, Fk_DT to Fk_DirectorTurma, Financiado to
    ''' Financiamento, designacaoTurmas to NomeTurmaSumario, idTurmaExp to IDTurmaExportacao,
    ''' idEscolaTurma to idEscola and niv_ufcd to NivelUFCD. Many neighbouring arguments share a
    ''' type, so a misplaced Boolean or Integer compiles and lands in the wrong property.
    ''' </summary>
    Public Sub New(ByVal Pk_Turma As Integer, ByVal Percurso As String, ByVal Disciplina As String, ByVal Designacao As String, ByVal Inicio As String, ByVal Fim As String, ByVal Termo As Boolean, ByVal NomeTurma As String, ByVal Niveis As String, ByVal Pk_Curso As Integer, ByVal CodigoUFCD As Integer, ByVal Codigo_MISI As Integer, ByVal Fk_DT As Integer, ByVal Financiado As Boolean, ByVal DataFinalizacao As Date, ByVal idMatricula As Integer, ByVal idEscolaTurma As Integer, ByVal designacaoTurmas As String, ByVal expTurmaMisi As Boolean, ByVal idTurmaExp As Integer, ByVal agrupa As Boolean, ByVal consulta As Boolean, ByVal comFCT As Boolean, ByVal niv_ufcd As Integer, valSumarios As Boolean)
        ' The order of these assignments does not matter: each property is set once and none
        ' depends on another.
        Me.NivelUFCD = niv_ufcd
        Me.FCT = comFCT
        Me.TurmaParaConsulta = consulta
        Me.IDTurmaExportacao = idTurmaExp
        Me.AgrupamentoTurma = agrupa
        Me.ExpTurma = expTurmaMisi
        Me.NomeTurmaSumario = designacaoTurmas
        Me.DataFinalizacaoDeCurso = DataFinalizacao
        Me.IdMatricula = idMatricula
        Me.Pk_Turma = Pk_Turma
        Me.Percurso = Percurso
        Me.Disciplina = Disciplina
        Me.Designacao = Designacao
        Me.Inicio = Inicio
        Me.Fim = Fim
        Me.Termo = Termo
        Me.NomeTurma = NomeTurma
        Me.Niveis = Niveis
        Me.Pk_Curso = Pk_Curso
        Me.CodigoReferenciaUFCD = CodigoUFCD
        Me.CodigoMISI = Codigo_MISI
        Me.Fk_DirectorTurma = Fk_DT
        Me.Financiamento = Financiado
        Me.idEscola = idEscolaTurma
        Me.ValidarSumarios = valSumarios
    End Sub
End Class
End Namespace
