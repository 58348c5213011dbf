Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
    Partial Public Class SumarioApoioIndividual

        ''' <summary>The summary's numbering was cancelled by the school's management (as InovarDal's SumarioApoioIndividual keeps it).</summary>
        <XmlAttribute("NumeracaoCanceladaPelaGestao")>
        Public Property NumeracaoCanceladaPelaGestao() As Boolean
            Get
                ' Adds a Boolean flag to SumarioApoioIndividual and a reason key to
                ' SumarioApoioIndividualMotivoNaoNumerado, both read and written by name through
                ' each class's Columns. Each getter reads the column as a nullable value, so a
                ' NULL flag reads False and a NULL reason reads 0.
                Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao)
                Return columnValue.HasValue AndAlso columnValue.Value
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeracaoCanceladaPelaGestaoColumn() As TableSchema.TableColumn
            Get
                ' The column is looked up by name rather than by index, so the result does not
                ' depend on where it sits in the schema's column order.
                Return Schema.Columns.Find(Function(c) c.ColumnName = Columns.NumeracaoCanceladaPelaGestao)
            End Get
        End Property

    End Class

    Partial Public Class SumarioApoioIndividualMotivoNaoNumerado

        ''' <summary>The reason (MotivosSumarioNaoNumerado) the summary is not numbered.</summary>
        <XmlAttribute("Fk_Motivo")>
        Public Property Fk_Motivo() As Integer
            Get
                Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Motivo)
                ' A NULL reason reads as 0. There is no HasValue companion here, so NULL and a
                ' stored 0 cannot be told apart through this property.
                Return If(columnValue.HasValue, columnValue.Value, 0)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Fk_Motivo, value)
            End Set
        End Property

    End Class
End Namespace
