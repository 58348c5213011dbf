Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolaParalelismoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaParalelismoMISI
		Inherits ActiveRecord(Of EscolaParalelismoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is set up first because SetDefaults and MarkNew both
		''' work on the column list that GetTableSchema builds. MarkNew then flags the instance as a
		''' new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Column defaults
		''' are applied through ForceDefaults only when useDatabaseDefaults is True, so passing
		''' False leaves SetDefaults unapplied.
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
		''' The schema and defaults are set up before LoadByKey, so the loaded values replace the
		''' defaults. MarkNew is not called here, unlike the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Follows the same order as the key constructor, but the row is found by its value in one
		''' named column. Pass a name from the Columns structure, such as Columns.Paralelismo, so
		''' that it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. Because it is Shared, the schema it sets up belongs
		''' to the type and not to each instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. This lets shared
		''' callers such as CreateQuery and the typed column accessors work before any instance
		''' exists.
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
		''' Builds the column list only while IsSchemaInitialized is False. It then stores the list
		''' in BaseSchema and registers it with the provider named SubSonicProvider under the table
		''' name. The order of the Columns.Add calls fixes the indexes 0 to 4 used by the typed
		''' column accessors, so adding or reordering a column here means updating those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolaParalelismoMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EscolaParalelismoMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolaParalelismoMISI.ColumnName = "PK_EscolaParalelismoMISI"
				colvarPk_EscolaParalelismoMISI.DataType = DbType.Int32
				colvarPk_EscolaParalelismoMISI.MaxLength = 0
				' The database generates this key and it cannot be NULL, which is why its property
				' reads a plain Integer rather than a Nullable.
				colvarPk_EscolaParalelismoMISI.AutoIncrement = True
				colvarPk_EscolaParalelismoMISI.IsNullable = False
				colvarPk_EscolaParalelismoMISI.IsPrimaryKey = True
				colvarPk_EscolaParalelismoMISI.IsForeignKey = False
				colvarPk_EscolaParalelismoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaParalelismoMISI)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' Records the link to D_Escola. The column itself stays nullable, so a row may
				' carry no reference at all.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarParalelismo As New TableSchema.TableColumn(schema)
				colvarParalelismo.ColumnName = "Paralelismo"
				colvarParalelismo.DataType = DbType.String
				' Declares a limit of 50 characters for Paralelismo values.
				colvarParalelismo.MaxLength = 50
				colvarParalelismo.AutoIncrement = False
				colvarParalelismo.IsNullable = True
				colvarParalelismo.IsPrimaryKey = False
				colvarParalelismo.IsForeignKey = False
				colvarParalelismo.IsReadOnly = False
				schema.Columns.Add(colvarParalelismo)

				Dim colvarDataParalelismo As New TableSchema.TableColumn(schema)
				colvarDataParalelismo.ColumnName = "DataParalelismo"
				colvarDataParalelismo.DataType = DbType.DateTime
				colvarDataParalelismo.MaxLength = 0
				colvarDataParalelismo.AutoIncrement = False
				colvarDataParalelismo.IsNullable = True
				colvarDataParalelismo.IsPrimaryKey = False
				colvarDataParalelismo.IsForeignKey = False
				colvarDataParalelismo.IsReadOnly = False
				schema.Columns.Add(colvarDataParalelismo)

				Dim colvarNivelEnsino As New TableSchema.TableColumn(schema)
				colvarNivelEnsino.ColumnName = "NivelEnsino"
				colvarNivelEnsino.DataType = DbType.Int32
				colvarNivelEnsino.MaxLength = 0
				colvarNivelEnsino.AutoIncrement = False
				colvarNivelEnsino.IsNullable = True
				colvarNivelEnsino.IsPrimaryKey = False
				colvarNivelEnsino.IsForeignKey = False
				colvarNivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarNivelEnsino)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EscolaParalelismoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table. Going through the Schema property guarantees the
		''' schema is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolaParalelismoMISI")> _
		Public Property Pk_EscolaParalelismoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaParalelismoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaParalelismoMISI, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL column reads as 0, so the returned 0 cannot tell a missing value from a
				' stored zero. Use Fk_EscolaHasValue to tell them apart.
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
				' Returns True exactly when FK_Escola holds a value; NULL gives False.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True fills in 0 only when the column is NULL,
				' so an existing value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Paralelismo")> _
		Public Property Paralelismo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Paralelismo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Paralelismo, value)
			End Set
		End Property

		<XmlAttribute("DataParalelismo")> _
		Public Property DataParalelismo() As DateTime
			Get
				' A NULL date reads as 1 January 1900. DataParalelismoHasValue tells a stored date
				' apart from this fallback.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParalelismo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataParalelismo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataParalelismoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParalelismo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the date to NULL. True stores 1 January 1900 only if no date is
				' present, so any existing date is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataParalelismo)
				If Not value Then
					SetColumnValue(Columns.DataParalelismo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataParalelismo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NivelEnsino")> _
		Public Property NivelEnsino() As Integer
			Get
				' NULL reads as 0, the same rule as Fk_Escola.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears NivelEnsino to NULL. True writes 0 only when the column is
				' currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NivelEnsino, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid only because the primary key column is added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaParalelismoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ParalelismoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataParalelismoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				' Index 4 is the last column added. All five accessors follow the Add order in
				' GetTableSchema.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties pass to GetColumnValue and
		''' SetColumnValue. Each string must equal a ColumnName set in GetTableSchema; for example,
		''' the property Pk_EscolaParalelismoMISI maps to "PK_EscolaParalelismoMISI", which differs
		''' in casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Gives the structure the instance member that Visual Basic requires in every
			''' structure. The shared fields carry the column names.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EscolaParalelismoMISI As String = "PK_EscolaParalelismoMISI"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Paralelismo As String = "Paralelismo"
			Public Shared DataParalelismo As String = "DataParalelismo"
			Public Shared NivelEnsino As String = "NivelEnsino"
		End Structure
#End Region
	End Class
End Namespace
