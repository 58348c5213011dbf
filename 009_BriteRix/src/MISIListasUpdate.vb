Imports System.Data.SqlClient
Imports SubSonic

''' <summary>
''' Writes the ministry's (MISI) list of school groupings to D_AgrupamentosMISI: each one's name is
''' updated by its code, and codes not there yet are added.
''' </summary>
Public Class AgrupamentosUpdate

    Dim _cnn As String = ""

    Public Class Agrupamento
        Public Property Cod_Agrupamento As String
        Public Property Nome_Agrupamento As String
        Public Property Cod_Concelho As String
    End Class

    Public Sub Save(ByVal lAgrupamentos As List(Of Agrupamento))
        For Each a As Agrupamento In lAgrupamentos.Where(Function(x) Trim(x.Cod_Agrupamento & "") <> "")
            MISIListas.Upsert(_cnn, "D_AgrupamentosMISI", "Cod_Agrupamento", Trim(a.Cod_Agrupamento),
                              New Dictionary(Of String, Object) From {{"Nome_Agrupamento", a.Nome_Agrupamento & ""}})
        Next
    End Sub

    Public Sub New(ByVal NomeProvider As String)
        Me._cnn = DataService.GetInstance(NomeProvider).DefaultConnectionString
    End Sub
End Class

''' <summary>
''' Writes the ministry's (MISI) list of schools to D_EscolasMISI: each school's grouping, name and
''' head-school mark are updated by its code, and codes not there yet are added.
''' </summary>
Public Class EscolasUpdate

    Dim _cnn As String = ""

    Public Class Escola
        Public Property Cod_Escola As Integer
        Public Property Cod_Agrupamento As Integer
        Public Property Nome_Escola As String
        Public Property Sede As String
        Public Property Cod_Concelho As String
    End Class

    Public Sub Save(ByVal lEscolas As List(Of Escola))
        For Each e As Escola In lEscolas
            MISIListas.Upsert(_cnn, "D_EscolasMISI", "Cod_Escola", e.Cod_Escola,
                              New Dictionary(Of String, Object) From {{"Agrup_ID", If(e.Cod_Agrupamento = 0, CObj(DBNull.Value), e.Cod_Agrupamento)},
                                                                      {"Nome", e.Nome_Escola & ""}, {"Sede", e.Sede & ""}})
        Next
    End Sub

    Public Sub New(ByVal NomeProvider As String)
        Me._cnn = DataService.GetInstance(NomeProvider).DefaultConnectionString
    End Sub
End Class

''' <summary>
''' Writes the ministry's (MISI) list of subjects to D_DisciplinasMISI: each subject's name,
''' parameter, notes and the mark of each teaching level it may be given in are updated by its
''' code, and codes not there yet are added. Level columns the table lacks are added first.
''' </summary>
Public Class DisciplinasUpdate

    Dim _cnn As String = ""

    Public Class Disciplina
        Public Property CodDisc As String
        ''' <summary>The subject's name (column Disciplina).</summary>
        Public Property yz As String
        Public Property TemParametro As String
        Public Property Observacoes As String
        Public Property PreEscolar As String
        Public Property BasReg1C As String
        Public Property BasReg2C As String
        Public Property BasReg3C As String
        Public Property BasRec1C As String
        Public Property BasRec2C As String
        Public Property BasRec3C As String
        Public Property Artistico_Musica As String
        Public Property Artistico_Danca As String
        Public Property BasVocacional As String
        Public Property Sec_Regular_CursosCH As String
        Public Property Sec_Artistico_ArtesVisuaisEAudioVisuais As String
        Public Property Sec_Artistico_Musica As String
        Public Property Sec_Artistico_Danca As String
        Public Property Sec_Profissional As String
        Public Property Sec_Recorrente_CursosCH As String
        Public Property Sec_Recorrente_CursosTecnologicos As String
        Public Property Sec_Recorrente_ArtesVisuaisEAudioVisuais As String
        Public Property Sec_Vocacional As String
        Public Property CEF As String
        Public Property EFA As String
        Public Property CET As String
    End Class

    ''' <summary>The level columns of the list, in the order of its properties.</summary>
    Private Shared ReadOnly Niveis() As String = {"PreEscolar", "BasReg1C", "BasReg2C", "BasReg3C", "BasRec1C", "BasRec2C", "BasRec3C",
        "Artistico_Musica", "Artistico_Danca", "BasVocacional", "Sec_Regular_CursosCH", "Sec_Artistico_ArtesVisuaisEAudioVisuais", "Sec_Artistico_Musica",
        "Sec_Artistico_Danca", "Sec_Profissional", "Sec_Recorrente_CursosCH", "Sec_Recorrente_CursosTecnologicos", "Sec_Recorrente_ArtesVisuaisEAudioVisuais",
        "Sec_Vocacional", "CEF", "EFA", "CET"}

    Public Sub Save(ByVal lDisciplinas As List(Of Disciplina))
        If lDisciplinas.Count = 0 Then Exit Sub
        For Each coluna In Niveis
            MilaLia.Core.SQL.X(_cnn, "IF COL_LENGTH('D_DisciplinasMISI', '" & coluna & "') IS NULL ALTER TABLE D_DisciplinasMISI ADD [" & coluna & "] VARCHAR(10) NULL")
        Next
        For Each d As Disciplina In lDisciplinas.Where(Function(x) IsNumeric(x.CodDisc))
            Dim valores As New Dictionary(Of String, Object) From {{"Disciplina", d.yz & ""}, {"TemParametro", d.TemParametro & ""}, {"Observacoes", d.Observacoes & ""}}
            For Each coluna In Niveis
                valores.Add(coluna, CStr(GetType(Disciplina).GetProperty(coluna).GetValue(d)) & "")
            Next
            MISIListas.Upsert(_cnn, "D_DisciplinasMISI", "CodDisc", CInt(d.CodDisc), valores)
        Next
    End Sub

    Public Sub New(ByVal NomeProvider As String)
        Me._cnn = DataService.GetInstance(NomeProvider).DefaultConnectionString
    End Sub
End Class

Friend Module MISIListas
    ''' <summary>Updates the row of the table whose key column holds Codigo with the values given, or adds it.</summary>
    Friend Sub Upsert(ByVal cnn As String, ByVal Tabela As String, ByVal ColunaCodigo As String, ByVal Codigo As Object, ByVal Valores As Dictionary(Of String, Object))
        Dim parametros As New List(Of SqlParameter) From {New SqlParameter("@Codigo", Codigo)}
        Dim i As Integer = 0
        Dim nomes As New List(Of String)
        For Each v In Valores
            nomes.Add("@V" & i)
            parametros.Add(New SqlParameter("@V" & i, If(v.Value, DBNull.Value)))
            i += 1
        Next
        Dim colunas As List(Of String) = Valores.Keys.Select(Function(c) "[" & c & "]").ToList
        Dim sets As String = String.Join(", ", colunas.Select(Function(c, k) c & " = " & nomes(k)))
        Dim sql As String = "UPDATE " & Tabela & " SET " & sets & " WHERE [" & ColunaCodigo & "] = @Codigo; " &
            "IF @@ROWCOUNT = 0 INSERT INTO " & Tabela & " ([" & ColunaCodigo & "], " & String.Join(", ", colunas) & ") VALUES (@Codigo, " & String.Join(", ", nomes) & ")"
        MilaLia.Core.SQL.X(cnn, sql, parametros.ToArray())
    End Sub
End Module
