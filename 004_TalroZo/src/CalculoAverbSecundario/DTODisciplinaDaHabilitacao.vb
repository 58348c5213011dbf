' Holds one discipline's record for a qualification. Each record pairs a three-integer discipline
' key with per-year grades for years 10, 11 and 12, plus CIF, the final grade, exam results and
' mandatory-exam flags. Callers build a record with either constructor, read a year's grade
' through the default indexer, and can write a record out as one tab-separated line.
Namespace CalculoAverbSecundario

    ''' <summary>
    ''' Being a structure, it is copied on assignment and compared field by field, so two instances
    ''' built from the same three numbers count as the same discipline.
    ''' </summary>
    Public Structure DTODisciplina
        Public Property ID As Integer
        Public Property IDGrupo As Integer
        Public Property IDTipo As Integer
        Public Sub New(ID As Integer, IDGrupo As Integer, IDTipo As Integer)
            Me.ID = ID
            Me.IDGrupo = IDGrupo
            Me.IDTipo = IDTipo
        End Sub
        ''' <summary>
        ''' Equals is the structure's value equality, so all three identifiers must match: (5,2,1)
        ''' differs from (5,2,3).
        ''' </summary>
        Public Shared Operator =(obj1 As DTODisciplina, obj2 As DTODisciplina) As Boolean
            Return obj1.Equals(obj2)
        End Operator
        Public Shared Operator <>(obj1 As DTODisciplina, obj2 As DTODisciplina) As Boolean
            Return Not obj1.Equals(obj2)
        End Operator
    End Structure

    Public Class DTODisciplinaDaHabilitacao
        Public Property Disciplina As DTODisciplina

        Public Property Nota10 As String
        Public Property Nota11 As String
        Public Property Nota12 As String
        Public Property CIF As Integer
        Public Property NotaFinal As String
        Public Property Exame As Integer
        Public Property ExameExterno As Integer

        Public Property SujeitaExameObrigatorio11 As Boolean
        Public Property SujeitaExameObrigatorio12 As Boolean

        Public Property Averbamento As Averbamentos

        Public Property Id As Integer

        Public Property IdLMN As Integer

        ''' <summary>
        ''' Wraps the three identifiers into a DTODisciplina and chains to the other constructor, so
        ''' both paths assign the same fields.
        ''' </summary>
        Public Sub New(IDDisciplina As Integer, IDGrupo As Integer, IDTipo As Integer, Nota10 As String, Nota11 As String, Nota12 As String, CIF As Integer, NotaFinal As String, Exame As Integer, ExameExterno As Integer, SujeitaExameObrigatorio11 As Boolean, SujeitaExameObrigatorio12 As Boolean, id_lmn As Integer)
            Me.New(New DTODisciplina(IDDisciplina, IDGrupo, IDTipo), Nota10, Nota11, Nota12, CIF, NotaFinal, Exame, ExameExterno, SujeitaExameObrigatorio11, SujeitaExameObrigatorio12, id_lmn)
        End Sub

        ''' <summary>
        ''' Averbamento and Id are not set here and keep their defaults until a caller assigns them.
        ''' </summary>
        Public Sub New(Disciplina As DTODisciplina, Nota10 As String, Nota11 As String, Nota12 As String, CIF As Integer, NotaFinal As String, Exame As Integer, ExameExterno As Integer, SujeitaExameObrigatorio11 As Boolean, SujeitaExameObrigatorio12 As Boolean, id_lmn As Integer)
            Me.IdLMN = id_lmn
            Me.Disciplina = Disciplina
            Me.Nota10 = Nota10
            Me.Nota11 = Nota11
            Me.Nota12 = Nota12
            Me.CIF = CIF
            Me.NotaFinal = NotaFinal
            Me.Exame = Exame
            Me.ExameExterno = ExameExterno
            Me.SujeitaExameObrigatorio11 = SujeitaExameObrigatorio11
            Me.SujeitaExameObrigatorio12 = SujeitaExameObrigatorio12
        End Sub

        ''' <summary>
        ''' Fields follow constructor order, and IdLMN, Id and Averbamento are left out. Booleans
        ''' print as True or False, e.g. 5, 2, 1, 14, 15, 16, 15, 15, 0, 0, False, True joined by
        ''' tabs.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Join(vbTab, Disciplina.ID, Disciplina.IDGrupo, Disciplina.IDTipo, Nota10, Nota11, Nota12, CIF, NotaFinal, Exame, ExameExterno, SujeitaExameObrigatorio11, SujeitaExameObrigatorio12)
        End Function

        Default Public ReadOnly Property Nota(ano As Anos) As String
            Get
                Select Case ano
                    Case Anos.Dez
                        Return Nota10

                    Case Anos.Onze
                        Return Nota11

                    Case Anos.Doze
                        Return Nota12
                    ' Any Anos value other than the three school years yields an empty string
                    ' rather than an error.
                    Case Else
                        Return ""
                End Select
            End Get
        End Property


    End Class


End Namespace
