Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaTurnoModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaTurnoModulo
		Inherits ActiveRecord(Of OfertaTurnoModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first because the default setup and every
		''' later column access work against its column list. MarkNew comes last so that a later
		''' save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips InitSetDefaults. Database defaults
		''' are applied only when useDatabaseDefaults is True, so with False the columns are left as
		''' the base class initialises them before MarkNew runs.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single wrapper through which the constructors apply defaults, so a change to default
		''' handling is made in one place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key equals keyID. MarkNew is not called here, so this
		''' instance stands for an existing row rather than a new one.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnName against columnValue. Pass one of the Columns names, for
		''' example Columns.Numero, so that the name matches a column defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by the constructors and the Schema property. It only delegates
		''' to GetTableSchema, which does nothing once the schema is initialised, so calling it
		''' repeatedly is cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table description on first access when BaseSchema is still Nothing. This lets
		''' static callers such as CreateQuery and the typed column properties work before any
		''' instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the table description once and registers it with the provider. Later calls stop
		''' at the IsSchemaInitialized test, so the column definitions here are the single
		''' description used for loads, inserts and updates of this table.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_OfertaTurnoModulo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incremented and not nullable, so the database assigns it on
				' insert. Columns are added in the order 0 to 3, and the typed column properties
				' further down rely on exactly that order.
				Dim colvarPk_OfertaTurnoModulo As New TableSchema.TableColumn(schema)
				colvarPk_OfertaTurnoModulo.ColumnName = "PK_OfertaTurnoModulo"
				colvarPk_OfertaTurnoModulo.DataType = DbType.Int32
				colvarPk_OfertaTurnoModulo.MaxLength = 0
				colvarPk_OfertaTurnoModulo.AutoIncrement = True
				colvarPk_OfertaTurnoModulo.IsNullable = False
				colvarPk_OfertaTurnoModulo.IsPrimaryKey = True
				colvarPk_OfertaTurnoModulo.IsForeignKey = False
				colvarPk_OfertaTurnoModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaTurnoModulo)

				' This column and the two after it are nullable integers, which is why each of
				' their properties comes as a value and HasValue pair.
				Dim colvarFk_OfertaModular As New TableSchema.TableColumn(schema)
				colvarFk_OfertaModular.ColumnName = "FK_OfertaModular"
				colvarFk_OfertaModular.DataType = DbType.Int32
				colvarFk_OfertaModular.MaxLength = 0
				colvarFk_OfertaModular.AutoIncrement = False
				colvarFk_OfertaModular.IsNullable = True
				colvarFk_OfertaModular.IsPrimaryKey = False
				colvarFk_OfertaModular.IsForeignKey = False
				colvarFk_OfertaModular.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaModular)

				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				Dim colvarNumeroInicialSumario As New TableSchema.TableColumn(schema)
				colvarNumeroInicialSumario.ColumnName = "NumeroInicialSumario"
				colvarNumeroInicialSumario.DataType = DbType.Int32
				colvarNumeroInicialSumario.MaxLength = 0
				colvarNumeroInicialSumario.AutoIncrement = False
				colvarNumeroInicialSumario.IsNullable = True
				colvarNumeroInicialSumario.IsPrimaryKey = False
				colvarNumeroInicialSumario.IsForeignKey = False
				colvarNumeroInicialSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroInicialSumario)

				' BaseSchema is what the Schema property tests to decide whether to build again,
				' so it is set as soon as the column list is complete.
				BaseSchema = schema
				' The provider name here must match the one passed to DataService.GetInstance
				' above, so that both the table object and the provider refer to the same
				' registered schema.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_OfertaTurnoModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema makes sure the schema exists before the
		''' query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name uses Pk_ casing while the database column is PK_; the Columns
		''' structure supplies the database name. The value is read as a plain Integer because the
		''' key column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_OfertaTurnoModulo")> _
		Public Property Pk_OfertaTurnoModulo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaTurnoModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaTurnoModulo, value)
			End Set
		End Property

		<XmlAttribute("Fk_OfertaModular")> _
		Public Property Fk_OfertaModular() As Integer
			Get
				' A database NULL is read as 0, so a stored 0 and a NULL look the same through
				' this property. Check Fk_OfertaModularHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaModular, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML so that only the value attribute is serialised. Setting False stores
		''' NULL, while setting True stores 0 only when the column is currently NULL. For example,
		''' NULL then True gives 0, but 7 then True keeps 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaModular)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				' Uses the same NULL-to-0 mapping as Fk_OfertaModular, so NumeroHasValue is needed
				' to distinguish a real 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroInicialSumario")> _
		Public Property NumeroInicialSumario() As Integer
			Get
				' NULL also reads as 0 here. Check NumeroInicialSumarioHasValue before treating a
				' 0 as a stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroInicialSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroInicialSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroInicialSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroInicialSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroInicialSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroInicialSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroInicialSumario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These lookups are positional: indexes 0 to 3 follow the Add order in GetTableSchema.
		''' Reordering those additions silently changes which column each property returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_OfertaTurnoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroInicialSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the property accessors and by LoadByParam
		''' callers. Each value must equal the ColumnName string set in GetTableSchema, or reads and
		''' writes will target no column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' fills that role only. The column names themselves are Shared and need no instance.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_OfertaTurnoModulo As String = "PK_OfertaTurnoModulo"
			Public Shared Fk_OfertaModular As String = "FK_OfertaModular"
			Public Shared Numero As String = "Numero"
			Public Shared NumeroInicialSumario As String = "NumeroInicialSumario"
		End Structure
#End Region
	End Class
End Namespace
