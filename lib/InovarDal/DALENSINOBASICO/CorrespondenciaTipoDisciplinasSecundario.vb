Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_CorrespondenciaTipoDisciplinasSecundario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CorrespondenciaTipoDisciplinasSecundario
		Inherits ActiveRecord(Of CorrespondenciaTipoDisciplinasSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row: the table description is set up, then the class defaults are
		''' applied, then MarkNew flags the row as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. ForceDefaults runs only when useDatabaseDefaults is True;
		''' otherwise the row is marked new with no defaults applied.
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
		''' Loads the row whose key equals keyID; MarkNew is not called, so the row's state follows
		''' from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column filter; pass a name from the Columns structure, for example
		''' Columns.Fk_MatrizCurricular, so it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs first in each constructor so that the column definitions exist before defaults or
		''' loading use them.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lets shared callers such as CreateQuery and the typed column accessors trigger schema
		''' construction without an instance.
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
		''' Builds the description only while IsSchemaInitialized is False; after registration,
		''' repeat calls do nothing.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name appears twice (here and in AddSchema), and both copies must
				' change together.
				Dim schema As New TableSchema.Table("C_CorrespondenciaTipoDisciplinasSecundario", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order sets the positional indexes: PK_CorrespondenciaTipoDisciplina is
				' 0, FK_MatrizCurricular is 1 and FK_TipoDisciplina is 2.
				Dim colvarPk_CorrespondenciaTipoDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_CorrespondenciaTipoDisciplina.ColumnName = "PK_CorrespondenciaTipoDisciplina"
				colvarPk_CorrespondenciaTipoDisciplina.DataType = DbType.Int32
				colvarPk_CorrespondenciaTipoDisciplina.MaxLength = 0
				colvarPk_CorrespondenciaTipoDisciplina.AutoIncrement = True
				colvarPk_CorrespondenciaTipoDisciplina.IsNullable = False
				colvarPk_CorrespondenciaTipoDisciplina.IsPrimaryKey = True
				colvarPk_CorrespondenciaTipoDisciplina.IsForeignKey = False
				colvarPk_CorrespondenciaTipoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_CorrespondenciaTipoDisciplina)

				' Although named like foreign keys, both FK_ columns are declared with
				' IsForeignKey False and are nullable.
				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_TipoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_TipoDisciplina.ColumnName = "FK_TipoDisciplina"
				colvarFk_TipoDisciplina.DataType = DbType.Int32
				colvarFk_TipoDisciplina.MaxLength = 0
				colvarFk_TipoDisciplina.AutoIncrement = False
				colvarFk_TipoDisciplina.IsNullable = True
				colvarFk_TipoDisciplina.IsPrimaryKey = False
				colvarFk_TipoDisciplina.IsForeignKey = False
				colvarFk_TipoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoDisciplina)

				' Assigning BaseSchema is what the Schema property checks, so it is set before the
				' provider registration.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_CorrespondenciaTipoDisciplinasSecundario", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a query over this table, building the schema on first use through Schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CorrespondenciaTipoDisciplina")> _
		Public Property Pk_CorrespondenciaTipoDisciplina() As Integer
			Get
				' The key is non-nullable, so it is read directly as an Integer without a NULL
				' branch.
				Return GetColumnValue(Of Integer)(Columns.Pk_CorrespondenciaTipoDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CorrespondenciaTipoDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' NULL maps to 0, so a caller cannot tell an absent value from a stored 0 without
				' Fk_MatrizCurricularHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True sets 0 only when nothing is stored, so a value such as 5
				' survives being set True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
				' Uses the same NULL-to-0 mapping as Fk_MatrizCurricular; use
				' Fk_TipoDisciplinaHasValue to distinguish NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule: clearing writes NULL, and setting True only turns NULL into 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CorrespondenciaTipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is valid only while the key stays the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names feed GetColumnValue and SetColumnValue and must match the ColumnName strings
		''' exactly, for example "FK_MatrizCurricular" rather than the property's "Fk_" spelling.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must have at least one instance member; this field
			''' satisfies that requirement and carries nothing.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CorrespondenciaTipoDisciplina As String = "PK_CorrespondenciaTipoDisciplina"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
		End Structure
#End Region
	End Class
End Namespace
