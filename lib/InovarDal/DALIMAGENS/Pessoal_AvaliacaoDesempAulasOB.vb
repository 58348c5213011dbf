Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the Pessoal_AvaliacaoDesempAulasOB table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Pessoal_AvaliacaoDesempAulasOB
		Inherits ActiveRecord(Of Pessoal_AvaliacaoDesempAulasOB)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for inserting. The shared schema is built first so that later
		''' column reads and writes can resolve against it. Code-side defaults are then applied, and
		''' MarkNew flags the instance so that a save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This blank-record constructor never calls SetDefaults. When useDatabaseDefaults is True
		''' it takes defaults through ForceDefaults; when it is False the record starts with no
		''' defaults applied before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults so that the parameterless constructor and both loading
		''' constructors share one defaults step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key. Schema and defaults are set up first, so the
		''' load has a schema to map into.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching any column name against a value. The name should be one of the
		''' strings in Columns so that it matches a column in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter pass through here, so the schema gets built on
		''' first use whichever entry point is reached first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. This lets shared helpers such
		''' as CreateQuery and the typed column properties work before any instance has been
		''' constructed.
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
		''' The IsSchemaInitialized guard makes repeated calls do nothing, so the column list below
		''' is assembled once and then shared by the type.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named SubSonicProviderImagens, the same name
				' the schema is registered under at the end of this method.
				Dim schema As New TableSchema.Table("Pessoal_AvaliacaoDesempAulasOB", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Primary key column: Int32, auto-increment and non-nullable, so the database
				' supplies the value on insert.
				Dim colvarPk_Pessoal_AvaliacaoDesempAulasOB As New TableSchema.TableColumn(schema)
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.ColumnName = "PK_Pessoal_AvaliacaoDesempAulasOB"
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.DataType = DbType.Int32
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.MaxLength = 0
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.AutoIncrement = True
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.IsNullable = False
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.IsPrimaryKey = True
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.IsForeignKey = False
				colvarPk_Pessoal_AvaliacaoDesempAulasOB.IsReadOnly = False
				' Columns are added in a fixed order, and the Typed Columns region indexes into
				' that order: PK is 0, DeletedBy 1, DeletedOn 2, Ficheiro 3,
				' FK_PessoalAulasObservadas 4 and NomeFicheiro 5. Adding a column anywhere but the
				' end shifts every later index.
				schema.Columns.Add(colvarPk_Pessoal_AvaliacaoDesempAulasOB)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				' This binary column backs the Byte() property Ficheiro. Because it is nullable,
				' that property can return Nothing.
				colvarFicheiro.DataType = DbType.Binary
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

				Dim colvarFk_PessoalAulasObservadas As New TableSchema.TableColumn(schema)
				colvarFk_PessoalAulasObservadas.ColumnName = "FK_PessoalAulasObservadas"
				colvarFk_PessoalAulasObservadas.DataType = DbType.Int32
				colvarFk_PessoalAulasObservadas.MaxLength = 0
				colvarFk_PessoalAulasObservadas.AutoIncrement = False
				colvarFk_PessoalAulasObservadas.IsNullable = True
				colvarFk_PessoalAulasObservadas.IsPrimaryKey = False
				colvarFk_PessoalAulasObservadas.IsForeignKey = True
				colvarFk_PessoalAulasObservadas.IsReadOnly = False
				' Marked as a foreign key to I_PessoalAulasObservadas. The column is nullable, so
				' a record can be saved without that link.
				colvarFk_PessoalAulasObservadas.ForeignKeyTableName = "I_PessoalAulasObservadas"
				schema.Columns.Add(colvarFk_PessoalAulasObservadas)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' BaseSchema is assigned before the provider registration, so from here on the
				' Schema getter no longer rebuilds.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("Pessoal_AvaliacaoDesempAulasOB", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. Going through Schema makes sure the schema exists
		''' first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name starts with "Pk_", while the database column string in Columns
		''' starts with "PK_". The getter and setter use the Columns string.
		''' </summary>
		<XmlAttribute("Pk_Pessoal_AvaliacaoDesempAulasOB")> _
		Public Property Pk_Pessoal_AvaliacaoDesempAulasOB() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Pessoal_AvaliacaoDesempAulasOB)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Pessoal_AvaliacaoDesempAulasOB, value)
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn is reported as 1 Jan 1900, so a stored 1900-01-01 and a null
				' look the same here. Read DeletedOnHasValue to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML because it only mirrors whether DeletedOn is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True stores 1 Jan 1900 only when the column
				' is currently null; a date already present is left unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				' Returns Nothing when no file bytes are stored.
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("Fk_PessoalAulasObservadas")> _
		Public Property Fk_PessoalAulasObservadas() As Integer
			Get
				' A null link is returned as 0, so check Fk_PessoalAulasObservadasHasValue to tell
				' it apart from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAulasObservadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalAulasObservadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalAulasObservadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAulasObservadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link to null. True writes 0 only when the column is null and
				' otherwise keeps the current value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalAulasObservadas)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalAulasObservadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalAulasObservadas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor reads Schema.Columns by position, so its index must match the Add
		''' order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Pessoal_AvaliacaoDesempAulasOBColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalAulasObservadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the column names every property getter and setter looks up. Each must
		''' equal the ColumnName set in GetTableSchema, including the "PK_" and "FK_" capitals.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Pessoal_AvaliacaoDesempAulasOB As String = "PK_Pessoal_AvaliacaoDesempAulasOB"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared Fk_PessoalAulasObservadas As String = "FK_PessoalAulasObservadas"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
