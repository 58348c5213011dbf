Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the LogotiposRelatoriosSase table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LogotiposRelatoriosSase
		Inherits ActiveRecord(Of LogotiposRelatoriosSase)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built before SetDefaults touches any column,
		''' and MarkNew makes a later save insert the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Applies defaults through ForceDefaults only when useDatabaseDefaults is True. Otherwise
		''' the record is marked new with no default step at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, keyed and column constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row with PK_LogotiposRelatoriosSase equal to keyID, after defaults are set.
		''' The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column value. Pass a Columns string, such as
		''' Columns.Fk_Escola with 3 for a row whose FK_Escola is 3.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in every constructor so the column list exists before defaults or loads.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so static members work without an instance.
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
		''' Built once while IsSchemaInitialized is false. The three columns are added in the order
		''' that the typed column accessors assume: 0 for the key, 1 for FK_Escola and 2 for
		''' LogoCamaraMunicipal.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("LogotiposRelatoriosSase", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, non-nullable primary key.
				Dim colvarPk_LogotiposRelatoriosSase As New TableSchema.TableColumn(schema)
				colvarPk_LogotiposRelatoriosSase.ColumnName = "PK_LogotiposRelatoriosSase"
				colvarPk_LogotiposRelatoriosSase.DataType = DbType.Int32
				colvarPk_LogotiposRelatoriosSase.MaxLength = 0
				colvarPk_LogotiposRelatoriosSase.AutoIncrement = True
				colvarPk_LogotiposRelatoriosSase.IsNullable = False
				colvarPk_LogotiposRelatoriosSase.IsPrimaryKey = True
				colvarPk_LogotiposRelatoriosSase.IsForeignKey = False
				colvarPk_LogotiposRelatoriosSase.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogotiposRelatoriosSase)

				' Optional link to I_Escola. Its NULL is exposed through Fk_EscolaHasValue.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "I_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarLogoCamaraMunicipal As New TableSchema.TableColumn(schema)
				colvarLogoCamaraMunicipal.ColumnName = "LogoCamaraMunicipal"
				colvarLogoCamaraMunicipal.DataType = DbType.Binary
				colvarLogoCamaraMunicipal.MaxLength = 0
				colvarLogoCamaraMunicipal.AutoIncrement = False
				colvarLogoCamaraMunicipal.IsNullable = True
				colvarLogoCamaraMunicipal.IsPrimaryKey = False
				colvarLogoCamaraMunicipal.IsForeignKey = False
				colvarLogoCamaraMunicipal.IsReadOnly = False
				schema.Columns.Add(colvarLogoCamaraMunicipal)

				' Set after the column list is complete, then registered on the
				' SubSonicProviderImagens provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("LogotiposRelatoriosSase", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			' Going through Schema guarantees the table description exists before the query is
			' built.
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LogotiposRelatoriosSase")> _
		Public Property Pk_LogotiposRelatoriosSase() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogotiposRelatoriosSase)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogotiposRelatoriosSase, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' NULL comes back as 0, which looks the same as a stored 0. Fk_EscolaHasValue
				' separates the two.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				' True whenever the column is not NULL, even when it holds 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True turns a NULL into 0 and keeps any stored number.
				' Example: with NULL, True stores 0; with 4, True leaves 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("LogoCamaraMunicipal")> _
		Public Property LogoCamaraMunicipal() As Byte()
			Get
				' Read and written as a Byte array, mapped to the binary column
				' LogoCamaraMunicipal.
				Return GetColumnValue(Of Byte())(Columns.LogoCamaraMunicipal)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.LogoCamaraMunicipal, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index must match the Add order in GetTableSchema, or the accessor returns the wrong
		''' column.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogotiposRelatoriosSaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LogoCamaraMunicipalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name strings used by the properties. Each must match the ColumnName set in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LogotiposRelatoriosSase As String = "PK_LogotiposRelatoriosSase"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared LogoCamaraMunicipal As String = "LogoCamaraMunicipal"
		End Structure
#End Region
	End Class
End Namespace
