Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ConfiguracaoTitulosProgramas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoTitulosPrograma
		Inherits ActiveRecord(Of ConfiguracaoTitulosPrograma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before SetDefaults so that the defaults can see the columns. MarkNew
		''' makes a later save insert a new D_ConfiguracaoTitulosProgramas row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. Database defaults are applied only when
		''' useDatabaseDefaults is True; otherwise the record is just marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless and the loading constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by primary key. Because MarkNew is not called, the record reflects whatever
		''' LoadByKey found.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. The name should come from the Columns structure so it
		''' matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Delegates to GetTableSchema, which builds the schema only on the first call.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The lazy build means shared members such as CreateQuery and the typed column properties
		''' work without any instance having been created.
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
		''' Builds and registers the schema once per provider. Column indexes come from the add
		''' order: 0 PK, 1 FK_Nivel, 2 DisplayTextDominios, 3 DisplayTextConteudos, 4
		''' DisplayTextDesritores. The typed column properties depend on that order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ConfiguracaoTitulosProgramas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-incremented by the database and cannot be null.
				Dim colvarPk_ConfiguracaoTitulosPrograma As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoTitulosPrograma.ColumnName = "PK_ConfiguracaoTitulosPrograma"
				colvarPk_ConfiguracaoTitulosPrograma.DataType = DbType.Int32
				colvarPk_ConfiguracaoTitulosPrograma.MaxLength = 0
				colvarPk_ConfiguracaoTitulosPrograma.AutoIncrement = True
				colvarPk_ConfiguracaoTitulosPrograma.IsNullable = False
				colvarPk_ConfiguracaoTitulosPrograma.IsPrimaryKey = True
				colvarPk_ConfiguracaoTitulosPrograma.IsForeignKey = False
				colvarPk_ConfiguracaoTitulosPrograma.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoTitulosPrograma)

				' FK_Nivel is nullable and declared here as not a foreign key. Its property turns
				' null into 0.
				Dim colvarFk_Nivel As New TableSchema.TableColumn(schema)
				colvarFk_Nivel.ColumnName = "FK_Nivel"
				colvarFk_Nivel.DataType = DbType.Int32
				colvarFk_Nivel.MaxLength = 0
				colvarFk_Nivel.AutoIncrement = False
				colvarFk_Nivel.IsNullable = True
				colvarFk_Nivel.IsPrimaryKey = False
				colvarFk_Nivel.IsForeignKey = False
				colvarFk_Nivel.IsReadOnly = False
				schema.Columns.Add(colvarFk_Nivel)

				' The three display-text columns are nullable strings. Their properties return
				' Nothing for null.
				Dim colvarDisplayTextDominios As New TableSchema.TableColumn(schema)
				colvarDisplayTextDominios.ColumnName = "DisplayTextDominios"
				colvarDisplayTextDominios.DataType = DbType.String
				colvarDisplayTextDominios.MaxLength = 0
				colvarDisplayTextDominios.AutoIncrement = False
				colvarDisplayTextDominios.IsNullable = True
				colvarDisplayTextDominios.IsPrimaryKey = False
				colvarDisplayTextDominios.IsForeignKey = False
				colvarDisplayTextDominios.IsReadOnly = False
				schema.Columns.Add(colvarDisplayTextDominios)

				Dim colvarDisplayTextConteudos As New TableSchema.TableColumn(schema)
				colvarDisplayTextConteudos.ColumnName = "DisplayTextConteudos"
				colvarDisplayTextConteudos.DataType = DbType.String
				colvarDisplayTextConteudos.MaxLength = 0
				colvarDisplayTextConteudos.AutoIncrement = False
				colvarDisplayTextConteudos.IsNullable = True
				colvarDisplayTextConteudos.IsPrimaryKey = False
				colvarDisplayTextConteudos.IsForeignKey = False
				colvarDisplayTextConteudos.IsReadOnly = False
				schema.Columns.Add(colvarDisplayTextConteudos)

				Dim colvarDisplayTextDesritores As New TableSchema.TableColumn(schema)
				colvarDisplayTextDesritores.ColumnName = "DisplayTextDesritores"
				colvarDisplayTextDesritores.DataType = DbType.String
				colvarDisplayTextDesritores.MaxLength = 0
				colvarDisplayTextDesritores.AutoIncrement = False
				colvarDisplayTextDesritores.IsNullable = True
				colvarDisplayTextDesritores.IsPrimaryKey = False
				colvarDisplayTextDesritores.IsForeignKey = False
				colvarDisplayTextDesritores.IsReadOnly = False
				schema.Columns.Add(colvarDisplayTextDesritores)

				' Assigning BaseSchema ends the lazy build in Schema. The provider registration
				' makes the table known under its own name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ConfiguracaoTitulosProgramas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query over this table on each call.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read without a null check because the key column is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracaoTitulosPrograma")> _
		Public Property Pk_ConfiguracaoTitulosPrograma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoTitulosPrograma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracaoTitulosPrograma, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Nivel reads as 0, which looks the same as a stored 0; Fk_NivelHasValue
		''' distinguishes the two. Assigning any integer, 0 included, makes the column non-null.
		''' </summary>
		<XmlAttribute("Fk_Nivel")> _
		Public Property Fk_Nivel() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Nivel, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to null. Setting True stores 0 only when it is null, so
		''' a value of 3 stays 3. Reading returns whether the column is non-null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If Not value Then
					SetColumnValue(Columns.Fk_Nivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Nivel, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null passes through as Nothing, and any string, including an empty one, is stored as
		''' given.
		''' </summary>
		<XmlAttribute("DisplayTextDominios")> _
		Public Property DisplayTextDominios() As String
			Get
				Return GetColumnValue(Of String)(Columns.DisplayTextDominios)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DisplayTextDominios, value)
			End Set
		End Property

		''' <summary>
		''' Same pass-through behaviour as DisplayTextDominios.
		''' </summary>
		<XmlAttribute("DisplayTextConteudos")> _
		Public Property DisplayTextConteudos() As String
			Get
				Return GetColumnValue(Of String)(Columns.DisplayTextConteudos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DisplayTextConteudos, value)
			End Set
		End Property

		''' <summary>
		''' The column name is spelled DisplayTextDesritores, and this property uses exactly that
		''' spelling through Columns.
		''' </summary>
		<XmlAttribute("DisplayTextDesritores")> _
		Public Property DisplayTextDesritores() As String
			Get
				Return GetColumnValue(Of String)(Columns.DisplayTextDesritores)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DisplayTextDesritores, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoTitulosProgramaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is FK_Nivel. Reordering columns in GetTableSchema would break this mapping.
		''' </summary>
		Public Shared ReadOnly Property Fk_NivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DisplayTextDominiosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DisplayTextConteudosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DisplayTextDesritoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name constants used as keys for GetColumnValue and SetColumnValue. Each string must
		''' equal the ColumnName set in GetTableSchema; note the PK_ and FK_ capitalisation there.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ConfiguracaoTitulosPrograma As String = "PK_ConfiguracaoTitulosPrograma"
			Public Shared Fk_Nivel As String = "FK_Nivel"
			Public Shared DisplayTextDominios As String = "DisplayTextDominios"
			Public Shared DisplayTextConteudos As String = "DisplayTextConteudos"
			Public Shared DisplayTextDesritores As String = "DisplayTextDesritores"
		End Structure
#End Region
	End Class
End Namespace
