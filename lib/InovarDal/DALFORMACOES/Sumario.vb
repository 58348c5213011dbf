Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALFORMACOES
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_Sumario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Sumario
		Inherits ActiveRecord(Of Sumario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record: the schema is made ready, SetDefaults applies the column
		''' defaults, and MarkNew flags the record as not yet stored in F_Sumario.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only True applies database defaults through ForceDefaults. False leaves the columns
		''' without defaults, because InitSetDefaults is skipped. The record is marked new in both
		''' cases.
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
		''' Loads the F_Sumario row whose PK_Sumario equals keyID, after the schema and defaults are
		''' set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by comparing the named column with columnValue. Use the strings in Columns; note
		''' that the text column is named Sumario, not SumarioX.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor, so the schema exists before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use. Shared members such as CreateQuery then work without an
		''' instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The body runs only while the schema is not initialized. It adds the eight columns in
			' a fixed order, and the typed column accessors depend on that order.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("F_Sumario", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only non-nullable column. It is auto-incrementing and is read as
				' a plain Integer.
				Dim colvarPk_Sumario As New TableSchema.TableColumn(schema)
				colvarPk_Sumario.ColumnName = "PK_Sumario"
				colvarPk_Sumario.DataType = DbType.Int32
				colvarPk_Sumario.MaxLength = 0
				colvarPk_Sumario.AutoIncrement = True
				colvarPk_Sumario.IsNullable = False
				colvarPk_Sumario.IsPrimaryKey = True
				colvarPk_Sumario.IsForeignKey = False
				colvarPk_Sumario.IsReadOnly = False
				schema.Columns.Add(colvarPk_Sumario)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarDataEscritaSumario As New TableSchema.TableColumn(schema)
				colvarDataEscritaSumario.ColumnName = "DataEscritaSumario"
				colvarDataEscritaSumario.DataType = DbType.DateTime
				colvarDataEscritaSumario.MaxLength = 0
				colvarDataEscritaSumario.AutoIncrement = False
				colvarDataEscritaSumario.IsNullable = True
				colvarDataEscritaSumario.IsPrimaryKey = False
				colvarDataEscritaSumario.IsForeignKey = False
				colvarDataEscritaSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataEscritaSumario)

				' This is the only foreign key, and it points at F_FormacaoModular_FModular. Its
				' property reads NULL as 0.
				Dim colvarFk_FormacaoModular_FModular As New TableSchema.TableColumn(schema)
				colvarFk_FormacaoModular_FModular.ColumnName = "FK_FormacaoModular_FModular"
				colvarFk_FormacaoModular_FModular.DataType = DbType.Int32
				colvarFk_FormacaoModular_FModular.MaxLength = 0
				colvarFk_FormacaoModular_FModular.AutoIncrement = False
				colvarFk_FormacaoModular_FModular.IsNullable = True
				colvarFk_FormacaoModular_FModular.IsPrimaryKey = False
				colvarFk_FormacaoModular_FModular.IsForeignKey = True
				colvarFk_FormacaoModular_FModular.IsReadOnly = False
				colvarFk_FormacaoModular_FModular.ForeignKeyTableName = "F_FormacaoModular_FModular"
				schema.Columns.Add(colvarFk_FormacaoModular_FModular)

				Dim colvarHoraFim As New TableSchema.TableColumn(schema)
				colvarHoraFim.ColumnName = "HoraFim"
				colvarHoraFim.DataType = DbType.DateTime
				colvarHoraFim.MaxLength = 0
				colvarHoraFim.AutoIncrement = False
				colvarHoraFim.IsNullable = True
				colvarHoraFim.IsPrimaryKey = False
				colvarHoraFim.IsForeignKey = False
				colvarHoraFim.IsReadOnly = False
				schema.Columns.Add(colvarHoraFim)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarNumeroSumario As New TableSchema.TableColumn(schema)
				colvarNumeroSumario.ColumnName = "NumeroSumario"
				colvarNumeroSumario.DataType = DbType.Int32
				colvarNumeroSumario.MaxLength = 0
				colvarNumeroSumario.AutoIncrement = False
				colvarNumeroSumario.IsNullable = True
				colvarNumeroSumario.IsPrimaryKey = False
				colvarNumeroSumario.IsForeignKey = False
				colvarNumeroSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSumario)

				' The variable is named SumarioX, but the database column it describes is Sumario.
				Dim colvarSumarioX As New TableSchema.TableColumn(schema)
				colvarSumarioX.ColumnName = "Sumario"
				colvarSumarioX.DataType = DbType.String
				colvarSumarioX.MaxLength = 0
				colvarSumarioX.AutoIncrement = False
				colvarSumarioX.IsNullable = True
				colvarSumarioX.IsPrimaryKey = False
				colvarSumarioX.IsForeignKey = False
				colvarSumarioX.IsReadOnly = False
				schema.Columns.Add(colvarSumarioX)

				' Stores the table where Schema reads it and registers it with the provider under
				' F_Sumario, the same name given to the constructor above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("F_Sumario", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Sumario")> _
		Public Property Pk_Sumario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Sumario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Sumario, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A NULL Data reads as 1 January 1900, which looks the same as a stored
				' 1900-01-01. Use DataHasValue to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1900-01-01 only if Data is NULL and keeps an
				' existing date. Example: NULL, then True, gives 1900-01-01 with DataHasValue
				' True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataEscritaSumario")> _
		Public Property DataEscritaSumario() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEscritaSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEscritaSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataEscritaSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEscritaSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True fills a NULL with 1900-01-01 and leaves a set
				' value alone.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEscritaSumario)
				If Not value Then
					SetColumnValue(Columns.DataEscritaSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEscritaSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FormacaoModular_FModular")> _
		Public Property Fk_FormacaoModular_FModular() As Integer
			Get
				' NULL reads as 0, so a missing link and a stored 0 look the same here.
				' Fk_FormacaoModular_FModularHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FormacaoModular_FModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FormacaoModular_FModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular)
				If Not value Then
					SetColumnValue(Columns.Fk_FormacaoModular_FModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FormacaoModular_FModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraFim")> _
		Public Property HoraFim() As DateTime
			Get
				' A NULL end time reads as 1900-01-01, and HoraFimHasValue is the NULL test.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.HoraFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.HoraFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HoraFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.HoraFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other date flags: False gives NULL, and True on NULL gives
				' 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.HoraFim)
				If Not value Then
					SetColumnValue(Columns.HoraFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HoraFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Returns the stored text unchanged, or Nothing for NULL.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("NumeroSumario")> _
		Public Property NumeroSumario() As Integer
			Get
				' A NULL summary number reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the column is NULL, so an existing
				' number such as 5 stays 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The XML attribute is SumarioX, while the value is stored in the Sumario column.
		''' Serialized names therefore differ from the column name.
		''' </summary>
		<XmlAttribute("SumarioX")> _
		Public Property SumarioX() As String
			Get
				Return GetColumnValue(Of String)(Columns.SumarioX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_SumarioColumn() As TableSchema.TableColumn
			Get
				' Each index is the column's position in GetTableSchema, from 0 for Pk_Sumario to
				' 7 for the Sumario text. Adding a column there shifts the later indexes.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataEscritaSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FormacaoModular_FModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioXColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the Sumario column, which SumarioX reads and writes.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x meets VB's requirement that a structure has an instance field. The shared strings
			''' are the column keys.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Sumario As String = "PK_Sumario"
			Public Shared Data As String = "Data"
			Public Shared DataEscritaSumario As String = "DataEscritaSumario"
			Public Shared Fk_FormacaoModular_FModular As String = "FK_FormacaoModular_FModular"
			Public Shared HoraFim As String = "HoraFim"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared NumeroSumario As String = "NumeroSumario"
			''' <summary>
			''' The SumarioX key holds the column name Sumario. This is the link between the
			''' property and its database column.
			''' </summary>
			Public Shared SumarioX As String = "Sumario"
		End Structure
#End Region
	End Class
End Namespace
