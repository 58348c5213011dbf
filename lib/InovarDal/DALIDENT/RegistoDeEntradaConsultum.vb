Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_RegistoDeEntradaConsulta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoDeEntradaConsultum
		Inherits ActiveRecord(Of RegistoDeEntradaConsultum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema must exist before SetDefaults runs and before any property reads a column.
		''' MarkNew then flags the record as not yet saved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. With True it calls ForceDefaults instead, and with
		''' False it leaves the columns without defaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults come first and LoadByKey then replaces them with the stored row's values.
		''' MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The column name is looked up in this class's schema. The Columns structure holds the
		''' valid spellings, such as Columns.IdUtilizador.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes D_RegistoDeEntradaConsulta with eight columns, from
		''' PK_RegistoDeEntradaConsulta at position 0 to ModifiedBy at 7. Adding or reordering
		''' columns here shifts the positions that the typed column properties return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_RegistoDeEntradaConsulta", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoDeEntradaConsulta As New TableSchema.TableColumn(schema)
				colvarPk_RegistoDeEntradaConsulta.ColumnName = "PK_RegistoDeEntradaConsulta"
				colvarPk_RegistoDeEntradaConsulta.DataType = DbType.Int32
				colvarPk_RegistoDeEntradaConsulta.MaxLength = 0
				colvarPk_RegistoDeEntradaConsulta.AutoIncrement = True
				colvarPk_RegistoDeEntradaConsulta.IsNullable = False
				colvarPk_RegistoDeEntradaConsulta.IsPrimaryKey = True
				colvarPk_RegistoDeEntradaConsulta.IsForeignKey = False
				colvarPk_RegistoDeEntradaConsulta.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoDeEntradaConsulta)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				' DataEntrada and DataSaida are nullable DateTime columns. Their properties read
				' null as 1 January 1900.
				Dim colvarDataEntrada As New TableSchema.TableColumn(schema)
				colvarDataEntrada.ColumnName = "DataEntrada"
				colvarDataEntrada.DataType = DbType.DateTime
				colvarDataEntrada.MaxLength = 0
				colvarDataEntrada.AutoIncrement = False
				colvarDataEntrada.IsNullable = True
				colvarDataEntrada.IsPrimaryKey = False
				colvarDataEntrada.IsForeignKey = False
				colvarDataEntrada.IsReadOnly = False
				schema.Columns.Add(colvarDataEntrada)

				Dim colvarDataSaida As New TableSchema.TableColumn(schema)
				colvarDataSaida.ColumnName = "DataSaida"
				colvarDataSaida.DataType = DbType.DateTime
				colvarDataSaida.MaxLength = 0
				colvarDataSaida.AutoIncrement = False
				colvarDataSaida.IsNullable = True
				colvarDataSaida.IsPrimaryKey = False
				colvarDataSaida.IsForeignKey = False
				colvarDataSaida.IsReadOnly = False
				schema.Columns.Add(colvarDataSaida)

				Dim colvarDescricaoUtilizador As New TableSchema.TableColumn(schema)
				colvarDescricaoUtilizador.ColumnName = "DescricaoUtilizador"
				colvarDescricaoUtilizador.DataType = DbType.String
				colvarDescricaoUtilizador.MaxLength = 0
				colvarDescricaoUtilizador.AutoIncrement = False
				colvarDescricaoUtilizador.IsNullable = True
				colvarDescricaoUtilizador.IsPrimaryKey = False
				colvarDescricaoUtilizador.IsForeignKey = False
				colvarDescricaoUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoUtilizador)

				' IdAluno is a string column, while IdUtilizador below is Int32. Neither is
				' flagged as a foreign key.
				Dim colvarIdAluno As New TableSchema.TableColumn(schema)
				colvarIdAluno.ColumnName = "IdAluno"
				colvarIdAluno.DataType = DbType.String
				colvarIdAluno.MaxLength = 0
				colvarIdAluno.AutoIncrement = False
				colvarIdAluno.IsNullable = True
				colvarIdAluno.IsPrimaryKey = False
				colvarIdAluno.IsForeignKey = False
				colvarIdAluno.IsReadOnly = False
				schema.Columns.Add(colvarIdAluno)

				' IdUtilizador is nullable Int32, so its property pairs with IdUtilizadorHasValue
				' and reads 0 when null.
				Dim colvarIdUtilizador As New TableSchema.TableColumn(schema)
				colvarIdUtilizador.ColumnName = "IdUtilizador"
				colvarIdUtilizador.DataType = DbType.Int32
				colvarIdUtilizador.MaxLength = 0
				colvarIdUtilizador.AutoIncrement = False
				colvarIdUtilizador.IsNullable = True
				colvarIdUtilizador.IsPrimaryKey = False
				colvarIdUtilizador.IsForeignKey = False
				colvarIdUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarIdUtilizador)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' Once BaseSchema is assigned, Schema returns it without calling SetSQLProps
				' again.
				BaseSchema = schema
				' The table name given to AddSchema matches the one passed to the Table
				' constructor at the start of this method.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_RegistoDeEntradaConsulta", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoDeEntradaConsulta")> _
		Public Property Pk_RegistoDeEntradaConsulta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoDeEntradaConsulta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoDeEntradaConsulta, value)
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null DataEntrada reads as 1 January 1900. Use DataEntradaHasValue to tell a missing
		''' entry time from a stored 1900-01-01.
		''' </summary>
		<XmlAttribute("DataEntrada")> _
		Public Property DataEntrada() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEntrada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Only the True branch needs this value, to decide whether a placeholder is
				' written.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntrada)
				' False clears DataEntrada to null. True writes the 1900 placeholder only when the
				' column is null, so a recorded entry time stays.
				If Not value Then
					SetColumnValue(Columns.DataEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEntrada, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DataSaida follows the same mapping. A record with an entry time but no exit time reads
		''' DataSaida as 1900-01-01 and DataSaidaHasValue as False.
		''' </summary>
		<XmlAttribute("DataSaida")> _
		Public Property DataSaida() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSaida, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so a null DataSaida is serialized only as its 1900
		''' placeholder. Reading that XML back in stores the placeholder date rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSaidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSaida)
				If Not value Then
					SetColumnValue(Columns.DataSaida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSaida, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoUtilizador")> _
		Public Property DescricaoUtilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoUtilizador, value)
			End Set
		End Property

		''' <summary>
		''' IdAluno is held as text with no conversion or check on what is assigned.
		''' </summary>
		<XmlAttribute("IdAluno")> _
		Public Property IdAluno() As String
			Get
				Return GetColumnValue(Of String)(Columns.IdAluno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.IdAluno, value)
			End Set
		End Property

		''' <summary>
		''' A null IdUtilizador reads as 0. Any Integer assigned, 0 included, is stored as a value.
		''' </summary>
		<XmlAttribute("IdUtilizador")> _
		Public Property IdUtilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdUtilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdUtilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IdUtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdUtilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True writes 0 only when it is null, leaving an existing
				' user id as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdUtilizador)
				If Not value Then
					SetColumnValue(Columns.IdUtilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdUtilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column properties return by position in Schema.Columns. Position 0 is the primary
		''' key, the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoDeEntradaConsultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataSaidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IdAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property IdUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Position 7 is ModifiedBy, the last column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings keyed by the properties above. Each must equal the ColumnName set in
		''' GetTableSchema, for example "PK_RegistoDeEntradaConsulta" for
		''' Pk_RegistoDeEntradaConsulta.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must have an instance member. This field satisfies that and
			''' carries no data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RegistoDeEntradaConsulta As String = "PK_RegistoDeEntradaConsulta"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared DataEntrada As String = "DataEntrada"
			Public Shared DataSaida As String = "DataSaida"
			Public Shared DescricaoUtilizador As String = "DescricaoUtilizador"
			Public Shared IdAluno As String = "IdAluno"
			Public Shared IdUtilizador As String = "IdUtilizador"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
