Imports SubSonic

Namespace DAL
    Partial Public Class ProfessorSintese

        ' The teacher's remarks of each period (Observacoes1Periodo..3Periodo), beside the difficulties and
        ' strategies of each period: text columns like them, which the generated schema
        ' lacks; they are added to it once, before the record is first used, so that loads and saves
        ' carry them.
        Shared Sub New()
            Dim t As TableSchema.Table = Schema
            For Each nome In {Columns.Observacoes1Periodo, Columns.Observacoes2Periodo, Columns.Observacoes3Periodo}
                If Not t.Columns.Exists(Function(c) String.Equals(c.ColumnName, nome, StringComparison.OrdinalIgnoreCase)) Then
                    t.Columns.Add(New TableSchema.TableColumn(t) With {.ColumnName = nome, .DataType = DbType.AnsiString,
                                  .MaxLength = Integer.MaxValue, .IsNullable = True})
                End If
            Next
        End Sub

        Public Property Observacoes1Periodo() As String
            Get
                Return GetColumnValue(Of String)(Columns.Observacoes1Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Observacoes1Periodo, value)
            End Set
        End Property

        Public Property Observacoes2Periodo() As String
            Get
                Return GetColumnValue(Of String)(Columns.Observacoes2Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Observacoes2Periodo, value)
            End Set
        End Property

        Public Property Observacoes3Periodo() As String
            Get
                Return GetColumnValue(Of String)(Columns.Observacoes3Periodo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Observacoes3Periodo, value)
            End Set
        End Property

        Partial Public Structure Columns
            Public Shared Observacoes1Periodo As String = "Observacoes1Periodo"
            Public Shared Observacoes2Periodo As String = "Observacoes2Periodo"
            Public Shared Observacoes3Periodo As String = "Observacoes3Periodo"
        End Structure

    End Class
End Namespace
