' Writes parish records into the D_FreguesiasMISI table. Save reads the whole table once, keeps
' only the input records that have observations, and then, for each record, either inserts a new
' row when its code is absent or updates only the observacoes column of the existing row. All SQL
' is built as text with quotes doubled by SqlTexto. It runs on the connection string taken from
' the named SubSonic provider in the constructor.
Imports SubSonic

Public Class UniaoDeFreguesiasUpdate

    Dim _cnn As String = ""

    Public Class RegistosIdent
        Public Property Id As Integer
        Public Property FreguesiaAntiga As String
    End Class

    Public Class Freguesia
        Public Property Cod_Freguesia As String
        Public Property Freguesia As String
        Public Property DesignacaoSimplificada As String
        Public Property Observacoes As String
    End Class

    Public Sub Save(ByVal lFreguesias As List(Of Freguesia))
        ' An empty list returns before the table is read.
        If lFreguesias.Count = 0 Then Exit Sub
        Dim dt As DataTable = GetFreguesias()
        ' In Visual Basic, Nothing compares equal to "", so records whose Observacoes is null or
        ' empty are both dropped here.
        Dim lFreg As List(Of Freguesia) = lFreguesias.Where(Function(x) x.Observacoes <> "").ToList
        For Each freg As Freguesia In lFreg
            ' dt is not reloaded after inserts, so a code repeated in the input is checked against
            ' the original rows each time.
            If dt.Select("CodFreg = '" & SqlTexto(freg.Cod_Freguesia) & "'").Count = 0 Then InsertFreguesia(freg) Else UpdateFreguesia(freg)
        Next
    End Sub

    Private Function GetFreguesias() As DataTable
        Dim sql As String = "select * from D_FreguesiasMISI "
        Dim ds As DataSet = Actualizacoes_Funcoes.GetDataSet(Me._cnn, sql)
        Return ds.Tables(0)
    End Function

    Private Sub InsertFreguesia(ByVal freguesia As Freguesia)
        ' FreguesiaAscii receives DesignacaoSimplificada, and IDWinga is always written as 0.
        Dim sql As String = "insert into D_FreguesiasMISI (CodFreg, Freguesia, FreguesiaAscii, IDWinga, observacoes) "
        sql += "values ('" & SqlTexto(freguesia.Cod_Freguesia) & "','" & SqlTexto(freguesia.Freguesia) & "','" & SqlTexto(freguesia.DesignacaoSimplificada) & "',0 ,'" & SqlTexto(freguesia.Observacoes) & "')"
        Actualizacoes_Funcoes.ExecuteSQL(Me._cnn, sql)
    End Sub

    Private Sub UpdateFreguesia(ByVal freguesia As Freguesia)
        If freguesia.Observacoes = "" Then Exit Sub
        Dim sql As String = "update D_FreguesiasMISI set observacoes='" & SqlTexto(freguesia.Observacoes) & "' where CodFreg ='" & SqlTexto(freguesia.Cod_Freguesia) & "'"
        Actualizacoes_Funcoes.ExecuteSQL(Me._cnn, sql)

    End Sub

    Private Shared Function SqlTexto(ByVal valor As String) As String
        ' Null or empty is returned unchanged; when concatenated, it yields an empty literal ''.
        If String.IsNullOrEmpty(valor) Then Return valor
        ' For example, O'Leary becomes O''Leary, which keeps the quote inside the SQL literal.
        Return Replace(valor, "'", "''")
    End Function

    Public Sub New(ByVal NomeProvider As String)
        Me._cnn = DataService.GetInstance(NomeProvider).DefaultConnectionString
    End Sub
End Class
