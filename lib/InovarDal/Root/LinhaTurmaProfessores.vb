''' <summary>
''' A class ("R" + id for regular classes, "P" + id for professional ones) with its teachers, as placed in a
''' block of the meeting calendar (stored as a DALENSINOBASICO.BlocosTrumasReunio row).
''' </summary>
Public Class LinhaTurmaProfessores
    Public Property Turma As String
    Public Property ListaProfessores As List(Of Integer)
    Public Property BlocoX As Integer
    ''' <summary>The stored row (BlocosTrumasReunio); 0 while the line is not stored.</summary>
    Public Property IDBlocoTurma As Integer
    Public Property Opcao As Integer
    Public Property FkBloco As Integer

    ''' <summary>A class of the regular database ("R" key).</summary>
    Public ReadOnly Property Regular As Boolean
        Get
            Return If(Turma, "").StartsWith("R")
        End Get
    End Property

    ''' <summary>The class's id, without its "R"/"P" prefix; 0 when the key holds none.</summary>
    Public ReadOnly Property IDTurma As Integer
        Get
            Dim id As Integer
            Integer.TryParse(If(Turma, "").TrimStart("R"c, "P"c), id)
            Return id
        End Get
    End Property

    Public Sub New(turma As String, listaProfessores As List(Of Integer))
        Me.Turma = turma
        Me.ListaProfessores = If(listaProfessores, New List(Of Integer))
    End Sub

    Public Sub New(turma As String, blocoX As Integer, idBlocoTurma As Integer, opcao As Integer, fkBloco As Integer)
        Me.New(turma, New List(Of Integer))
        Me.BlocoX = blocoX
        Me.IDBlocoTurma = idBlocoTurma
        Me.Opcao = opcao
        Me.FkBloco = fkBloco
    End Sub

    ''' <summary>True when a teacher of this class already teaches a class of the block.</summary>
    Public Function TurmaTemProfessoresNobloco(bloco As List(Of LinhaTurmaProfessores)) As Boolean
        Return bloco.Any(Function(l) l.ListaProfessores.Any(Function(p) ListaProfessores.Contains(p)))
    End Function

    Public Sub SetFields(fkBloco As Integer, idBlocoTurma As Integer, opcao As Integer)
        Me.FkBloco = fkBloco
        Me.IDBlocoTurma = idBlocoTurma
        Me.Opcao = opcao
    End Sub

    ''' <summary>Stores the class in its block (a new row when not stored yet).</summary>
    Public Sub Save()
        Dim bt = If(IDBlocoTurma > 0, New DALENSINOBASICO.BlocosTrumasReunio(IDBlocoTurma), New DALENSINOBASICO.BlocosTrumasReunio())
        bt.Fk_Blocos = FkBloco
        bt.Turma = Turma
        bt.Save()
        IDBlocoTurma = bt.Pk_BlocosTrumasReunioes
    End Sub

    ''' <summary>Adds the teacher to the class's line of the list, adding the line when the class has none.</summary>
    Public Shared Sub AssociaProfessoresTurma(lista As LinkedList(Of LinhaTurmaProfessores), professor As Integer, turma As String)
        Dim linha = lista.FirstOrDefault(Function(l) l.Turma = turma)
        If linha Is Nothing Then
            linha = New LinhaTurmaProfessores(turma, New List(Of Integer))
            lista.AddLast(linha)
        End If
        If Not linha.ListaProfessores.Contains(professor) Then linha.ListaProfessores.Add(professor)
    End Sub

    ''' <summary>Copies of the lines, with lists of their own.</summary>
    Public Shared Function Clone(linhas As List(Of LinhaTurmaProfessores)) As List(Of LinhaTurmaProfessores)
        Return linhas.Select(Function(l) New LinhaTurmaProfessores(l.Turma, l.BlocoX, l.IDBlocoTurma, l.Opcao, l.FkBloco) With {
                                 .ListaProfessores = New List(Of Integer)(l.ListaProfessores)}).ToList()
    End Function
End Class
